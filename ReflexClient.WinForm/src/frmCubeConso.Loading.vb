' Loads and lays out the cube consolidation form and manages its connection to the gateway base.
' Each source of the consolidated cube list (the registry, the connected base, or the checked
' panels) rebuilds _Liste_Cubes_Conso. That list then drives the cube panels and both cube-type
' combos. The cube selected in the combo becomes _App_cube, whose registry keys, suffixed by
' environment id, fill the connection and restriction fields. A connection is opened into
' _oBaseERP by Connexion_Base_Passerelle, used at once, then closed by
' Deconnexion_Base_Passerelle. _ds_Env_Source must be loaded before the source combo is bound or
' its first row is read.
Imports System.Data.SqlClient
Imports System.Net.Mail
Imports System.Windows.Forms.DataVisualization.Charting
Imports ClosedXML.Excel
Imports ReflexClient.AppLayer
Imports ReflexClient.AppLayer.claAppCubeExcel
Imports ReflexClient.Common
Imports ReflexCube
Imports CalreVo.Kernel
Imports CalreVo.Kernel.GlobalWinFormTools
Imports VSDoc10

Partial Public Class frmCubeConso
    Inherits Form

#Region "Formulaire_Agencer_"
    ''' <summary>
    ''' Réaffiche le panneau des Restrictions lorsqu'un cube
    ''' sans cube parent est coché.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub Formulaire_Agencer_Panel_Cube()
        ' Only a cube with no parent type (0) gets the restrictions panel. For a child cube the
        ' label instead names the cube title and the parent's enum name, since its consolidation
        ' follows the parent's.
        If _App_cube.Info.TypeCubeParent = 0 Then
            pan_Restriction.Visible = True
            lbl_Message_Onglet_Cube.Visible = False
        Else
            pan_Restriction.Visible = False
            lbl_Message_Onglet_Cube.Text = g_Local.GetText(Asy.IdRes, "_#1549", "La consolidation du cube %1 est réalisée par la consolidation du cube %2.%/Reportez vous à la configuration de celui-ci.", {_App_cube.Info.TitreCube, [Enum].GetName(GetType(eTypeCube), _App_cube.Info.TypeCubeParent)})
            lbl_Message_Onglet_Cube.Visible = True
        End If
    End Sub
    ''' <summary>
    ''' Panneau de paramétrage des tables d'un ERP
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub Formulaire_Agencer_ERP()
        ' The currency panel is shown only for the two gateway types "prileza" and "prosper". Any
        ' other value, including an empty string read from the registry, hides it.
        Select Case _Type_Source_Passerelle
            Case "prileza"
                pan_Devise.Visible = True
            Case "prosper"
                pan_Devise.Visible = True
            Case Else
                pan_Devise.Visible = False

        End Select
        ' The parameter flow panel rebuilds its controls for the same gateway type, so this call
        ' must follow any change of _Type_Source_Passerelle, as in Connexion_Base_Tester.
        flp_Parametres.Charger_Controles(_Type_Source_Passerelle)
    End Sub
#End Region

#Region "Formulaire_Charger_"
    ''' <summary>
    ''' Charge les informations des environnements consolidés dans le datatable
    ''' _ds_Env_Source
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub Formulaire_Charger_Env_Consolide()
        Dim myEnv As New claAppEnv(_oBag)
        ' A fresh dataset replaces the previous one on each call, so the source combo has to be
        ' rebound afterwards through Formulaire_Charger_Combo_Source to show the new rows.
        _ds_Env_Source = New dsEnv0()
        myEnv.Fill_Liste_Env_Consolide(_ds_Env_Source)
    End Sub
    ''' <summary>
    ''' Charge les informations des environnements sources de la consolidation
    ''' dans le datatable _ds_Env_Source. 
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub Formulaire_Charger_Env_Source()
        Dim myEnv As New claAppEnv(_oBag)
        ' Same replacement of _ds_Env_Source as for the consolidated environments; only the list
        ' filled by claAppEnv differs.
        _ds_Env_Source = New dsEnv0()
        myEnv.Fill_Liste_Env_Source(_ds_Env_Source)
    End Sub
    ''' <summary>
    ''' Charge les panneaux cubes. Il faut bien instancier avant 
    ''' la liste _Liste_Cubes_Conso, qui contient les cubes paramétrés comme "consolidés"
    ''' dans le registre
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub Formulaire_Charger_Panneaux_Cubes()
        Dim myElement As CtlPanelChkButton
        Dim myRow As dsCubeSchema.dtCubeInfoRow
        ' The flag stays raised for the whole rebuild, including the parent forcing at the end,
        ' which changes Checked after the CheckedChanged handlers are attached.
        _Flag_Chargement_Liste_Cubes_EnCours = True
        _ToolTip_Panneaux_Cubes.RemoveAll()
        ' Disposing a control removes it from its parent's Controls collection, so the count drops
        ' by one each pass until the panel is empty. The panels and their handlers are then
        ' rebuilt from scratch.
        While flp_Consolidation_Cubes.Controls.Count > 0
            flp_Consolidation_Cubes.Controls(0).Dispose()
        End While
        For Each v As eTypeCube In g_WinUser.Liste_Cube_User
            ' Multicube never gets a panel, so it can't be chosen for consolidation here.
            If v = eTypeCube.Multicube Then Continue For
            myRow = claAppCubeProvider.dt_CubeInfoLicence.FindByTypeCube(v)
            myElement = New CtlPanelChkButton()
            myElement.Id = v
            myElement.CheckBox.LabelText = claAppCubeProvider.dt_CubeInfoLicence.GetNomCube(v)
            myElement.Button1.Text = g_Local.GetText(Asy.IdRes, "_#2008", "Configuration mesures et axes...")
            ' Le bouton 2 n'est pas utilisé
            myElement.Deactivate_Button2()
            ' Le bouton 3 n'est pas utilisé pour un cube qui comporte un cube parent
            If Not myRow.TypeCubeParent = eTypeCube.Aucun Then
                myElement.Deactivate_Button3()
            End If
            ' Button 2 is deactivated on every panel, so button 3 is moved into its place.
            myElement.Button3.Location = myElement.Button2.Location
            flp_Consolidation_Cubes.SetFlowBreak(myElement, True)
            ' The checked state comes from _Liste_Cubes_Conso and is set before the handlers are
            ' attached below, so this initial check does not run chk_CheckboxCube_CheckedChanged.
            If _Liste_Cubes_Conso.Contains(v) = True Then
                myElement.CheckBox.Checked = True
            End If
            ' Ajout des handle
            AddHandler myElement.CheckBox.CheckedChanged, AddressOf chk_CheckboxCube_CheckedChanged
            AddHandler myElement.Button1.Click, AddressOf btn_ConfigAvance_Consolidation_Click
            AddHandler myElement.Button3.Click, AddressOf btn_Delete_1_cube_Click
            _ToolTip_Panneaux_Cubes.SetToolTip(myElement.Button1, g_Local.GetText(Asy.IdRes, "_#2070", "Créer, modifier les mesures et les axes configurables"))
            _ToolTip_Panneaux_Cubes.SetToolTip(myElement.Button3, g_Local.GetText(Asy.IdRes, "_#2071", "Effacer toutes les données de ce cube"))
            flp_Consolidation_Cubes.Controls.Add(myElement)
        Next
        ' Runs only once every panel exists, because a child's parent panel may come later in the
        ' list.
        Formulaire_Forcer_Cubes_Parent()
        _Flag_Chargement_Liste_Cubes_EnCours = False
    End Sub
    ''' <summary>
    ''' Remplit le combo des Environnements sources à partir de _ds_Env_Source
    ''' Il faut avoir instancié le datatable avant tout appel, avec soit
    ''' Formulaire_Charger_Env_Consolide, soit Formulaire_Charger_Env_Source
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub Formulaire_Charger_Combo_Source()
        Dim myEnv As New claAppEnv(_oBag)
        With cbo_Env_Source
            ' Expects _ds_Env_Source to hold at least one environment, since SelectedIndex is set
            ' to 0 below with no check on the row count.
            .DataSource = _ds_Env_Source.crmp_env
            .DisplayMember = "lib_env"
            .ValueMember = "id_env"
            'charge directement les infos de la liste déroulante
            .SelectedIndex = 0
        End With
    End Sub
    ''' <summary>
    ''' Chargement du combo avec les cubes décochés, on ne propose que
    ''' les cubes "consolidables"
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub Formulaire_Charger_Combo_TypeCube()
        ' The flag is raised while both combos are rebuilt and reselected, and it is lowered only
        ' at the very end.
        _Flag_Changement_Env_EnCours = True

        ' L'ordre des 3 instructions est très important pour éviter un
        ' SelectedIndexChanged dans le combo
        cbo_TypeCube.DataSource = Nothing
        ' A new table is built on each call from _Liste_Cubes_Conso, in list order. It holds the
        ' enum value as "id" and the licensed cube name as "libelle".
        dt_TypeCube = New DataTable
        With dt_TypeCube
            .Columns.Add("id", GetType(Int16))
            .Columns.Add("libelle", GetType(String))
            Dim myRow As DataRow
            For Each typeCube As eTypeCube In _Liste_Cubes_Conso
                myRow = .NewRow()
                myRow("id") = typeCube
                myRow("libelle") = claAppCubeProvider.dt_CubeInfoLicence.GetNomCube(typeCube)
                .Rows.Add(myRow)
            Next
        End With

        ' With no consolidated cube, the combo and the restrictions panel are disabled, and the
        ' selection is set to -1 below.
        If _Liste_Cubes_Conso.Count > 0 Then
            cbo_TypeCube.Enabled = True
            pan_Restriction.Enabled = True
        Else
            cbo_TypeCube.Enabled = False
            pan_Restriction.Enabled = False
        End If

        With cbo_TypeCube
            .DataSource = dt_TypeCube
            .DisplayMember = "libelle"
            .ValueMember = "id"
            If _Liste_Cubes_Conso.Count > 0 Then
                .SelectedIndex = 0
            Else
                .SelectedIndex = -1
            End If
        End With

        ' Combo Import Export
        cbo_ImportExport_TypeCube.DataSource = Nothing
        ' The import/export combo binds to a copy because two combos bound to one table share a
        ' position in the form's binding context, so choosing a cube in one would move the other.
        dt_ImportExport_TypeCube = dt_TypeCube.Copy
        If _Liste_Cubes_Conso.Count > 0 Then
            grp_ImportExport_ConfigCube.Enabled = True
        Else
            grp_ImportExport_ConfigCube.Enabled = False
        End If

        With cbo_ImportExport_TypeCube
            .DataSource = dt_ImportExport_TypeCube
            .DisplayMember = "libelle"
            .ValueMember = "id"
            If _Liste_Cubes_Conso.Count > 0 Then
                .SelectedIndex = 0
            Else
                .SelectedIndex = -1
            End If
        End With

        _Flag_Changement_Env_EnCours = False
    End Sub
    ''' <summary>
    ''' Lorsqu'un cube a un cube parent son panneau est coché et désactivé.
    ''' </summary>
    Private Sub Formulaire_Forcer_Cubes_Parent()
        Dim myCube1 As CtlPanelChkButton
        Dim myCube2 As CtlPanelChkButton
        Dim ret As eTypeCube
        Dim myRow As dsCubeSchema.dtCubeInfoRow

        ' Every control in the flow panel is a CtlPanelChkButton, as
        ' Formulaire_Charger_Panneaux_Cubes builds it. Only active check boxes are considered, and
        ' each visited one is first made editable again.
        For Each myCube1 In flp_Consolidation_Cubes.Controls
            If myCube1.CheckBox_Active Then
                myCube1.CheckBox.ReadOnly = False
                If myCube1.CheckBox.Checked Then
                    ret = CType(CShort(myCube1.Id), eTypeCube)
                    myRow = claAppCubeProvider.dt_CubeInfoLicence.FindByTypeCube(ret)
                    ' Example: if checked cube B has parent A, the inner loop finds A's panel by
                    ' Id, then checks it and sets it read-only. A itself has no parent, so nothing
                    ' more is forced when A is visited.
                    If myRow.TypeCubeParent <> eTypeCube.Aucun Then
                        ' Vérifie si son parent est dans la liste
                        For Each myCube2 In flp_Consolidation_Cubes.Controls
                            If CShort(myCube2.Id) = myRow.TypeCubeParent Then
                                myCube2.CheckBox.Checked = True
                                myCube2.CheckBox.ReadOnly = True
                            End If
                        Next
                    End If
                End If
            End If
        Next


    End Sub
#End Region

#Region "Action_Appelee_par_le_Bouton_MAJ_des_Parametres"
    ''' <summary>
    ''' Mise à jour automatique des paramètres liés aux tables de l'ERP
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub Action_Mise_A_Jour_Automatique_Parametres()
        Dim myConnexionOK As Boolean
        Dim myRow As dsEnv0.crmp_envRow

        f_Afficher_Action_en_cours("")
        Cursor.Current = Cursors.WaitCursor

        ' In ERP mode the connection values come from the first source environment row and its
        ' registry keys. Otherwise they come from the consolidation defaults plus the server and
        ' base typed in the form, and Charger_Infos_Env_Consolidation sets the remote id to the 1
        ' that the consolidated connection requires.
        If g_AppLayer.Type_Base_Consolidation = eTypeBaseConsolidation.ERP Then
            myRow = CType(_ds_Env_Source.crmp_env.Rows(0), dsEnv0.crmp_envRow)
            Charger_Infos_Source_Donnees(myRow)
            myConnexionOK = Connexion_Base_Passerelle(_Source_Datasourcename, _Source_Databasename, _Source_Id_Env_Distant)
        Else
            Charger_Infos_Env_Consolidation()
            myConnexionOK = Connexion_Base_Passerelle(txt_Datasourcename.BoxText, txt_Databasename.BoxText, _Source_Id_Env_Distant)
        End If

        ' A failed connection has already shown its message and closed itself, so only the success
        ' path reads the parameters and then closes the connection.
        If myConnexionOK Then
            Charger_Parametres_Depuis_ERP()
            Deconnexion_Base_Passerelle()
        End If

        Cursor.Current = Cursors.Default
        f_Afficher_Action_en_cours("")
    End Sub
#End Region

#Region "Action_Appelee_par_le_Bouton_MAJ_Avancée"
    ''' <summary>
    ''' Affichage du formulaire de Consolidation des Tables éditables
    ''' concerne les cubes Budget et Forecast
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub Action_Ouvrir_Fenetre_Consolidation_Table()
        ' The window is modal, and it is disposed only after ShowDialog returns.
        Dim myFrm As New frmCubeConsoTable
        myFrm.Formulaire_Configurer(_oBag)
        myFrm.ShowDialog()
        myFrm.Dispose()
    End Sub
    ''' <summary>
    ''' Affichage du formulaire de saisie des paramètres
    ''' le cube devient "consolidable" dans la liste déroulante due formulaire global
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub Action_Ouvrir_Fenetre_Avance(p_TypeCube As eTypeCube)
        Dim myFrm = New frmCubeMajAvance()
        ' Replaces the form's _App_cube with a new instance for the chosen cube, so later registry
        ' reads and writes of this form go to that cube. If no instance is returned, the method
        ' ends without showing the window.
        _App_cube = claAppCubeProvider.NewCube(_oBag, p_TypeCube, False, False)
        If _App_cube Is Nothing Then Exit Sub
        ' Nécessaire pour initialiser les données de l'environnement source
        ' et ainsi ouvrir un connexion obligatoire à la base ERP
        Charger_Infos_Source_Donnees(CType(_ds_Env_Source.crmp_env.Rows(0), dsEnv0.crmp_envRow))
        myFrm.Passerelle_Datasourcename = _Source_Datasourcename
        myFrm.Passerelle_Databasename = _Source_Databasename
        myFrm.Passerelle_Id_Env = _Source_Id_Env_Distant
        myFrm.Formulaire_Configurer(_oBag, _App_cube)
        ' Affichage de la fenetre
        myFrm.ShowDialog()
        ' Libération de la fenêtre
        myFrm.Dispose()
    End Sub
#End Region

#Region "Gestion_Connexion_Base_Passerelle"
    ''' <summary>
    ''' Vérifie si une connexion réseau est disponible
    ''' </summary>
    ''' <param name="p_TypeClient"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function Tester_Connexion_Reseau(ByVal p_TypeClient As String) As Boolean
        Dim myMsg As String
        ' With no network, the user gets an error and a failure line is added to the journal. The
        ' False result lets the caller stop before any connection attempt.
        If SystemTools.IsNetworkAvailable() = False Then
            ' Vous n'êtes actuellement connecté à aucun réseau
            Dim myCaption = g_Local.GetText(Asy.IdRes, "_#0202", "Connexion")
            myMsg = g_Local.GetText(Asy.IdRes, "_#0562", "La connexion avec la base %1 n'a pas pu être réalisée.", {p_TypeClient}) + _
            vbCrLf & g_Local.GetText(Asy.IdRes, "_#0537", "Vous n'êtes actuellement connecté à aucun réseau.")
            f_AffMsg(myMsg, vbCritical, myCaption)
            g_AppLayer.Ajouter_Info_Journal(String.Format("ECHEC Synchronisation CUBE : {0}", "Pas de connexion réseau"))
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Ouverture de la connexion à la base de l'ERP ou de la consolidée
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function Connexion_Base_Passerelle(ByVal p_DataSourceName As String,
        ByVal p_DataBaseName As String,
        ByVal p_Id_Env_Distant As Int32) As Boolean
        Dim myBaseInfo As New claDataBaseInfo
        With myBaseInfo
            .Source = "passerelle"
            .Moteur = "sql"
            .DataSourceName = p_DataSourceName
            .DataBaseName = p_DataBaseName
            ' Login and password always come from the application settings, whatever server and
            ' base are passed.
            .Login = My.Settings.PasserelleUserId
            .Password = My.Settings.PasserellePassword
        End With

        ' The progress label and wait cursor are used only outside batch mode. DoEvents lets the
        ' label paint before the blocking connection attempt.
        If _oBag.GlobalInfo.ModeBatch = False Then
            ' Affichage de la connexion en cours
            lbl_Progression.Text = g_Local.GetText(Asy.IdRes, "_#1070", "Connexion à la base %1 en cours...", {myBaseInfo.Source})
            Application.DoEvents()
            Cursor.Current = Cursors.WaitCursor
        End If

        Dim myRet As Boolean

        ' Both branches leave _oBaseERP open on success and set to Nothing on failure, so a caller
        ' must close it through Deconnexion_Base_Passerelle after use.
        If g_AppLayer.Type_Base_Consolidation = eTypeBaseConsolidation.ERP Then
            myRet = Connexion_Base_Passerelle_ERP(myBaseInfo, p_Id_Env_Distant)
        Else
            myRet = Connexion_Base_Passerelle_Consolidee(myBaseInfo, p_Id_Env_Distant)
        End If

        If _oBag.GlobalInfo.ModeBatch = False Then
            lbl_Progression.Text = ""
            lbl_Message_Progression.Text = ""
            Cursor.Current = Cursors.Default
        End If
        Return myRet
    End Function
    ''' <summary>
    ''' Connexion à la base de l'ERP
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function Connexion_Base_Passerelle_ERP(ByVal p_BaseInfo As claDataBaseInfo,
                                              ByVal p_Id_Env As Int32) As Boolean
        Dim myCaption = g_Local.GetText(Asy.IdRes, "_#0202", "Connexion")
        ' Every error shown here starts with the base label loaded by
        ' Charger_Infos_Source_Donnees.
        Dim myMsg As String = _Source_Libelle_Base + " :" & vbCrLf

        ' The gateway object is created for the remote environment id. The three checks below run
        ' in order and stop at the first failure, each time closing the connection.
        _oBaseERP = New claAppBaseCubePass(_oBag, p_Id_Env)

        If _oBaseERP.Connexion(p_BaseInfo) = False Then
            f_AffMsg(myMsg + _oBaseERP.ErrorMsg, vbCritical, myCaption)
            Deconnexion_Base_Passerelle()
            Return False
        End If

        ' The base version is checked against the version kept in the application registry.
        If _oBaseERP.Controler_Version_Base(g_AppLayer.Registry_Version_Base_Cube) = False Then
            f_AffMsg(myMsg + _oBaseERP.ErrorMsg, vbCritical, myCaption)
            Deconnexion_Base_Passerelle()
            Return False
        End If

        If _oBaseERP.Lire_Libelle_Environnement() = False Then
            myMsg += g_Local.GetText(Asy.IdRes, "_#1462", "La lecture de l'environnement a échoué.") & vbCr
            myMsg += g_Local.GetText(Asy.IdRes, "_#1461", "Vous ne pouvez pas vous connecter à cette base.")

            f_AffMsg(myMsg, vbCritical, myCaption)
            Deconnexion_Base_Passerelle()
            Return False
        End If
        Return True
    End Function
    ''' <summary>
    ''' Connexion à la base Source de la consolidation
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function Connexion_Base_Passerelle_Consolidee(ByVal p_BaseInfo As claDataBaseInfo, ByVal p_Id_Env As Int32) As Boolean
        ' The consolidated base is only reached with environment id 1. Any other id is rejected
        ' before a gateway object is created.
        If p_Id_Env <> 1 Then
            ' ------------------------------------------------------------------------
            ' Id_Env doit être égal à 1 si c'est une base consolidée
            ' ------------------------------------------------------------------------
            Dim myMsg = "Internal Error - Cannot Connect with id_env = 1" & vbCr
            myMsg += g_Local.GetText(Asy.IdRes, "_#1461", "Vous ne pouvez pas vous connecter à cette base.")
            f_AffMsg(myMsg, vbCritical, "")
            Return False
        End If

        _oBaseERP = New claAppBaseCubePass(_oBag, p_Id_Env)

        If _oBaseERP.Connexion_Consolidation(p_BaseInfo) = False Then
            f_AffMsg(_oBaseERP.ErrorMsg, vbCritical, "")
            Deconnexion_Base_Passerelle()
            Return False
        End If

        If _oBaseERP.Controler_Version_Base(g_AppLayer.Registry_Version_Base_Cube) = False Then
            f_AffMsg(_oBaseERP.ErrorMsg, vbCritical, "")
            Deconnexion_Base_Passerelle()
            Return False
        End If
        If _oBaseERP.Lire_Libelle_Environnement() = False Then
            f_AffMsg(_oBaseERP.ErrorMsg, vbCritical, "")
            Deconnexion_Base_Passerelle()
            Return False
        End If

        ' On success the connection is used at once: the consolidated cube list is read from the
        ' base and written to the registry, then the cube panels and type combos are rebuilt. A
        ' successful test or parameter update in this mode therefore also refreshes those
        ' controls, and _App_cube must not be Nothing here.
        Sauver_Liste_Cubes_Base_Cliente()
        Formulaire_Charger_Panneaux_Cubes()
        Formulaire_Charger_Combo_TypeCube()

        Return True
    End Function
    ''' <summary>
    ''' Déconnexion de la base de la passerelle
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub Deconnexion_Base_Passerelle()
        ' Can be called when nothing is open. The field ends as Nothing either way, so a failed
        ' connection leaves no gateway object behind.
        If _oBaseERP IsNot Nothing Then
            _oBaseERP.Terminate()
        End If
        _oBaseERP = Nothing
    End Sub
    ''' <summary>
    ''' Tests the server, base and environment typed in the form, then reports the result. It
    ''' returns False on a missing field or a failed connection, and True once the connection
    ''' succeeded.
    ''' </summary>
    Private Function Connexion_Base_Tester() As Boolean
        Dim myCaption As String
        Dim myCubeOK As Boolean = True

        f_Afficher_Action_en_cours("")

        Dim myTestEnv As Byte
        If g_AppLayer.Type_Base_Consolidation = eTypeBaseConsolidation.ERP Then
            ' An identifier outside 0 to 255 is left at 0. A value of 0 counts as not filled in.
            If txt_Id_Env_Source_Distant.GetIntegerValue >= 0 AndAlso txt_Id_Env_Source_Distant.GetIntegerValue <= Byte.MaxValue Then
                myTestEnv = CByte(txt_Id_Env_Source_Distant.GetIntegerValue)
            End If
        Else
            ' Consolidated mode always tests with id 1, which Connexion_Base_Passerelle_Consolidee
            ' requires.
            myTestEnv = 1
        End If

        If txt_Datasourcename.BoxText.Length = 0 OrElse txt_Databasename.BoxText.Length = 0 OrElse myTestEnv = 0 Then
            MsgBox(g_Local.GetText(Asy.IdRes, "_#0559", "Veuillez renseigner tous les champs avant de tester la connexion."), MsgBoxStyle.Exclamation, Me.Text)
            Return False
        End If

        Cursor.Current = Cursors.WaitCursor

        ' A server name without an instance gets one appended, and the box keeps it. For example,
        ' "SRV01" becomes "SRV01\SQLEXPRESS_VSW", while "SRV01\OTHER" is left as is.
        If txt_Datasourcename.BoxText.IndexOf("\") = -1 Then
            txt_Datasourcename.BoxText &= "\SQLEXPRESS_VSW"
        End If

        ' Tente la connexion
        If Connexion_Base_Passerelle(txt_Datasourcename.BoxText, txt_Databasename.BoxText, myTestEnv) = False Then
            f_Afficher_Action_en_cours("")
            Cursor.Current = Cursors.Default
            Return False
        End If
        ' The remote label and gateway type are read from the open connection before it is closed,
        ' and the ERP panels are then laid out for that type.
        txt_lib_Env_Source_Distant.BoxText = _oBaseERP.Lib_Env_Distant
        _Type_Source_Passerelle = _oBaseERP.Type_Source_Passerelle
        Formulaire_Agencer_ERP()

        myCaption = g_Local.GetText(Asy.IdRes, "_#0560", "Connexion avec la base %1 réalisée avec succès.",
                                    {g_Local.GetText(Asy.IdRes, "_#1066", "Passerelle")})

        ' The ERP company code and name are added only when the base returned a non-empty company
        ' name.
        If _oBaseERP.Raison_Sociale_ERP.Length > 0 Then
            myCaption += vbNewLine & vbNewLine & g_Local.GetText(Asy.IdRes, "_#1068", "Société ERP ") & " : [" & _oBaseERP.Code_Societe_ERP & "] " & _oBaseERP.Raison_Sociale_ERP
        End If

        ' Déconnexion
        Deconnexion_Base_Passerelle()

        f_Afficher_Action_en_cours("")
        Cursor.Current = Cursors.Default

        ' The connection is already closed at this point, so it is not held open while the user
        ' reads the modal message.
        MsgBox(myCaption, vbInformation, "")
        Return myCubeOK

    End Function
#End Region

#Region "Charger_xxxx ou Sauver_xxxx"
    ''' <summary>
    ''' Lecture de la liste des cubes consolidés dans la base
    ''' et sauvegarde de chaque cube dans le registre ENV
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub Sauver_Liste_Cubes_Base_Cliente()
        ' Needs an open _oBaseERP and a non-null _App_cube. Every cube of the user gets a key
        ' "<enum name>Consolider" set to True if the base returned it and False otherwise, which
        ' Charger_Liste_Cubes_depuis_Registre reads back.
        _Liste_Cubes_Conso = _oBaseERP.Charger_Liste_Cubes_Consolides(g_WinUser.Liste_Cube_User)
        Dim myBool As Boolean
        For Each v As eTypeCube In g_WinUser.Liste_Cube_User
            myBool = _Liste_Cubes_Conso.Contains(v)
            _App_cube.Registre_WriteKey_Env(v.ToString & "Consolider", CStr(myBool), False)
        Next
    End Sub

    ''' <summary>
    ''' chargement de la liste des cubes à partir du registre
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub Charger_Liste_Cubes_depuis_Registre()
        Dim myCubeInfo As dsCubeSchema.dtCubeInfoRow
        Dim myCubeName As String
        _Flag_Chargement_Liste_Cubes_EnCours = True
        _Liste_Cubes_Conso = New List(Of eTypeCube)
        For Each v As eTypeCube In g_WinUser.Liste_Cube_User
            myCubeInfo = claAppCubeProvider.dt_CubeInfoLicence.FindByTypeCube(v)
            ' The key name uses the enum name of the licensed row's TypeCube, matching the key
            ' written by Sauver_Liste_Cubes_Base_Cliente. A missing key defaults to False, which
            ' leaves the cube unchecked.
            myCubeName = [Enum].GetName(GetType(eTypeCube), myCubeInfo.TypeCube)
            If CBool(_App_cube.Registre_ReadKey_Env(myCubeName & "Consolider",
                                                          Boolean.FalseString, False)) Then
                ' Le cube sera coché
                _Liste_Cubes_Conso.Add(v)
            End If
        Next
        _Flag_Chargement_Liste_Cubes_EnCours = False
    End Sub
    ''' <summary>
    ''' Chargement de la liste des cubes dans le formulaire
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub Charger_Liste_Cubes_depuis_Formulaire()
        Dim myPanel As CtlPanelChkButton
        Dim ret As eTypeCube

        _Flag_Chargement_Liste_Cubes_EnCours = True
        _Liste_Cubes_Conso = New List(Of eTypeCube)
        ' Parents are forced first, so a parent that is checked only because of its child is also
        ' counted in the new list.
        Formulaire_Forcer_Cubes_Parent()
        For Each myPanel In flp_Consolidation_Cubes.Controls
            If myPanel.CheckBox_Active AndAlso myPanel.CheckBox.Checked Then
                ret = CType(CShort(myPanel.Id), eTypeCube)
                _Liste_Cubes_Conso.Add(ret)
            End If
        Next
        ' The combos are rebuilt from the new list, so unchecked cubes disappear from them.
        Formulaire_Charger_Combo_TypeCube()
        _Flag_Chargement_Liste_Cubes_EnCours = False
    End Sub

    ''' <summary>
    ''' Déclenchement du chargement des différents onglets, après
    ''' instanciation du cube.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub Charger_Configuration_Generale()
        ' Order matters: the panels read _Liste_Cubes_Conso, the combo is then rebuilt from the
        ' same list, and the source-data step selects the first cube and loads its settings.
        Charger_Configuration_Consolidation()
        Formulaire_Charger_Combo_TypeCube()
        Charger_Configuration_Source_Donnees()
    End Sub
    ''' <summary>
    ''' Chargement du formulaire Onglet Consolidation 
    ''' à partir du cube
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub Charger_Configuration_Consolidation()
        If _App_cube Is Nothing Then Return
        Formulaire_Charger_Panneaux_Cubes()
        ' Hiding unfilled columns defaults to True when the key is missing. The gateway type
        ' defaults to empty, which Formulaire_Agencer_ERP treats like any other unknown type.
        chk_CacherColonnesNonRenseignees.Checked = CBool(_App_cube.Registre_ReadKey_Env("CacherCol_NonRenseignees", Boolean.TrueString, False))
        _Type_Source_Passerelle = _App_cube.Registre_ReadKey_Env("ERPPasserelle", "", False)
    End Sub
    Private Sub Charger_Infos_Source_Donnees(p_row_env As dsEnv0.crmp_envRow)
        If _App_cube Is Nothing Then Return
        ' Registry keys are suffixed with the local environment id. For id_env 3, the remote id is
        ' read from "IdEnvDistant_3" (default 1), the server from "DataSourceName_3" (default the
        ' machine name), and the base from "DataBaseName_3" (default empty).
        _Source_Id_Env_Local = p_row_env.id_env
        ' Tente de lire l'environnement de la base local
        _Source_Id_Env_Distant = CInt(_App_cube.Registre_ReadKey_Env("IdEnvDistant_" & _Source_Id_Env_Local, CStr(1), False))
        ' A null consolidation code becomes an empty string, which also feeds the environment
        ' label built below.
        If p_row_env.Iscod_env_consolidationNull() Then
            _Source_Cod_Env_Consolidation = ""
        Else
            _Source_Cod_Env_Consolidation = p_row_env.cod_env_consolidation
        End If
        _Source_Datasourcename = _App_cube.Registre_ReadKey_Env("DataSourceName_" & _Source_Id_Env_Local, My.Computer.Name, False)
        _Source_Databasename = _App_cube.Registre_ReadKey_Env("DataBaseName_" & _Source_Id_Env_Local, "", False)
        _Source_Libelle_Base = p_row_env.lib_env
        _Source_Libelle_Env = g_Local.GetText(Asy.IdRes, "_#1465", "dans l'environnement %1",
                                               {_Source_Cod_Env_Consolidation})
    End Sub
    Private Sub Charger_Infos_Env_Consolidation()
        If _App_cube Is Nothing Then Return
        ' These are fixed values for the consolidation environment: both ids are 1, and server and
        ' base stay empty, so callers pass the server and base from the form's text boxes instead.
        _Source_Cod_Env_Consolidation = ""
        _Source_Id_Env_Local = 1
        _Source_Id_Env_Distant = 1
        _Source_Datasourcename = ""
        _Source_Databasename = ""
        _Source_Libelle_Base = ""
        _Source_Libelle_Env = g_Local.GetText(Asy.IdRes, "_#1466", "dans l'environnement de consolidation")
    End Sub
    Private Sub Charger_Configuration_Source_Donnees()
        If _App_cube Is Nothing Then Return

        ' In ERP mode the registry suffix is the environment chosen in the source combo. In
        ' consolidated mode it is always 1, and the sync date labels are hidden.
        If g_AppLayer.Type_Base_Consolidation = eTypeBaseConsolidation.ERP Then
            _Id_Env_Source_Combo = CInt(cbo_Env_Source.SelectedValueMember)
            f_Afficher_Dates_Synchro_Source()
        Else
            _Id_Env_Source_Combo = 1
            lbl_Source_DateFraicheur.Visible = False
            lbl_Source_DateSynchro.Visible = False
        End If

        txt_Datasourcename.BoxText = _App_cube.Registre_ReadKey_Env("DataSourceName_" & _Id_Env_Source_Combo, My.Computer.Name, False)
        ' The base name defaults to "reflexclient1" and the remote environment id to 1 when no key
        ' exists for this environment.
        txt_Databasename.BoxText = _App_cube.Registre_ReadKey_Env("DataBaseName_" & _Id_Env_Source_Combo, "reflexclient1", False)
        txt_Id_Env_Source_Distant.Value = _App_cube.Registre_ReadKey_Env("IdEnvDistant_" & _Id_Env_Source_Combo, CStr(1), False)
        txt_lib_Env_Source_Distant.BoxText = _App_cube.Registre_ReadKey_Env("LibEnvDistant_" & _Id_Env_Source_Combo, "", False)

        ' The flag is raised while the cube combo is reselected. Charger_Configuration_Cube is
        ' then called directly for the first cube.
        _Flag_Changement_Env_EnCours = True
        ' Ce sera le premier actif de la liste 
        If _Liste_Cubes_Conso.Count > 0 Then
            cbo_TypeCube.SelectedIndex = 0
        Else
            cbo_TypeCube.SelectedIndex = -1
        End If

        Charger_Configuration_Cube() ' appel de la configuration pour le cube sélectionné

        _Flag_Changement_Env_EnCours = False
    End Sub
    Private Function Charger_Configuration_Cube() As Boolean
        ' With no consolidated cube, the type id is reset to 0 and both restriction fields are
        ' cleared, and this still counts as success.
        If _Liste_Cubes_Conso.Count = 0 Then
            _Id_TypeCube = 0
            txt_AnneeMini.BoxText = ""
            txt_ComplementSelect.BoxText = ""
            Formulaire_Agencer_Panel_Cube()
            Return True
        End If

        ' Reads the enum value stored in the combo's "id" column. The new instance replaces
        ' _App_cube for every later registry access of this form.
        _Id_TypeCube = CByte(cbo_TypeCube.SelectedValue)
        _App_cube = claAppCubeProvider.NewCube(_oBag, CType(_Id_TypeCube, eTypeCube), False, False)
        If _App_cube Is Nothing Then
            f_AffMsg(g_Local.GetText(Asy.IdRes, "_#1067", "Impossible d'accéder à la classe Cube %1",
                                     {[Enum].GetName(GetType(eTypeCube),
                                                     cbo_TypeCube.SelectedValue)}), vbCritical, "")
            Return False
        End If
        ' Restrictions exist only for a cube without a parent, under the keys
        ' "<CodeCube>AnneeMini_<env id>" and "<CodeCube>ComplementSelect_<env id>". A child cube
        ' shows empty fields.
        If _App_cube.Info.TypeCubeParent = eTypeCube.Aucun Then
            txt_AnneeMini.BoxText = _App_cube.Registre_ReadKey_Env(_App_cube.CodeCube &
                    "AnneeMini_" & _Id_Env_Source_Combo, "", False)
            ' Nouveau champ complément select
            txt_ComplementSelect.BoxText = _App_cube.Registre_ReadKey_Env(_App_cube.CodeCube &
                    "ComplementSelect_" & _Id_Env_Source_Combo, "", False)
        Else
            txt_AnneeMini.BoxText = ""
            txt_ComplementSelect.BoxText = ""
        End If
        Formulaire_Agencer_Panel_Cube()
        Return True
    End Function
#End Region

#Region "Informations relatif à l'environnement source de l'ERP"
    ''' <summary>
    ''' Chargement des paramètres ERP dans le formulaire
    ''' avec les restrictions de devise et plain pied.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub Charger_Configuration_Parametres_ERP()
        If _App_cube Is Nothing Then Return
        ' The currency defaults to "€" when no key exists. The parameter panel then loads its own
        ' values from the same cube.
        txt_Devise.BoxText = _App_cube.Registre_ReadKey_Env("Devise", "€", False)
        flp_Parametres.Charger_Configuration(_App_cube)
    End Sub

    ''' <summary>
    ''' Chargement de la devise et des paramètres depuis l'ERP
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub Charger_Parametres_Depuis_ERP()
        ' Needs an open _oBaseERP, and if the currency read fails the text box keeps its value. A
        ' label over 5 characters is taken as a failed query and replaced by "€", while "EUR" is
        ' shown as "€": for example, "USD" stays, and "EUR" becomes "€".
        If _oBaseERP.Get_Libelle_Parametre(eParametreERP.Devise_Base, 0) Then
            If _oBaseERP.ParametreLibelle.Length > 5 Then
                ' Requete en erreur
                txt_Devise.BoxText = "€"
            Else
                txt_Devise.BoxText = _oBaseERP.ParametreLibelle
                If txt_Devise.BoxText = "EUR" Then
                    txt_Devise.BoxText = "€"
                End If
            End If
        End If
        ' The parameter panel reads its own values through the same open connection, before the
        ' caller closes it.
        flp_Parametres.Charger_Parametres_Depuis_ERP(_oBaseERP)
    End Sub
#End Region

#Region "Sauver_xxxx ou Charger_xxxx"
    Private Sub Sauver_Configuration_Generale()
        ' Saves the three parts in a fixed order: consolidation, then source data, then
        ' parameters.
        Sauver_Configuration_Consolidation()
        Sauver_Configuration_Source_Donnees()
        Sauver_Configuration_Parametres()
    End Sub
#End Region

End Class
