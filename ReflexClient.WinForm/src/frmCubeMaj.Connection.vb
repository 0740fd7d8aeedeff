' Builds connection settings for the cube's data source, opens that source, and saves or restores
' those settings through the per-environment registry. Each connection path, whether interactive,
' consolidation, file-based or batch, fills a claDataBaseInfo either from the form or from the
' registry. It then hands that object to Connexion_Initialiser_Base_Source, which replaces the
' shared _oBaseERP with the engine that matches the source. The path then runs a chain of checks
' where each step runs only if the previous one succeeded, and any failure ends with
' Deconnexion_Base_Source and a message built from _oBaseERP.ErrorMsg. The lists of checked cubes
' (_Liste_Cubes_Coches, _Liste_Cubes_Synchro, _Liste_Cubes_Vider, _Liste_Cubes_Conso) are shared
' form state that the loaders rebuild and that later steps read.
#Region "Imports"
Imports ReflexCube
Imports ReflexClient.Common
Imports ReflexClient.AppLayer
Imports VSCtl10cs.Dvn.WinForm.Cs
Imports CalreVo.Kernel.Logging

#End Region

Partial Public Class frmCubeMaj
  Inherits Form


#Region "Connexion Base Source"

  ''' <summary>
  ''' Construit les informations de connexion à partir de la saisie du formulaire
  ''' </summary>
  Private Function Connexion_Construire_BaseInfo() As claDataBaseInfo

    ' Only the fields of the chosen source branch are filled; for "fichier" the engine, driver and
    ' credentials are left unset, and DriverName is assigned only in the generic database branch.
    Dim xBaseInfo As New claDataBaseInfo
    ' The engine key is read up front even though only the generic database branch uses it.
    Dim xMoteur As String = CStr(cbo_Moteur.SelectedKey)

    With xBaseInfo

      .Source = _Type_Client_Source

      Select Case _Type_Client_Source
        Case "fichier"
          ' The combo key is the dictionary id, so the extension and separator below come from the
          ' selected entry and not from free text.
          _dicTypeFichier.Select(CInt(cbo_TypeFichier.SelectedKey))
          .FileType = _dicTypeFichier.SelectedItem.Extension
          .FileSeparator = _dicTypeFichier.SelectedItem.Separator
          .Folder = txt_DossierSource.BoxText

        Case "passerelle_conso"
          ' The consolidation gateway always uses the "sql" engine, and its credentials come from
          ' application settings rather than the login and password boxes.
          .Source = "passerelle_conso"
          .Moteur = "sql"
          .DataSourceName = txt_Datasourcename.BoxText
          .DataBaseName = txt_Databasename.BoxText
          .Login = My.Settings.PasserelleUserId
          .Password = My.Settings.PasserelleConsoPassword

        Case Else
          .Moteur = xMoteur
          .DataSourceName = txt_Datasourcename.BoxText
          .DataBaseName = txt_Databasename.BoxText
          .Login = txt_Login.BoxText
          .Password = txt_Password.BoxText

          ' A driver name is kept only for Oracle. For example, engine "ora" with the odp radio
          ' checked gives "odp", any other engine such as "sql" gives "".
          If xMoteur = "ora" Then
            If rad_Oracle_Driver_odp.Checked Then
              .DriverName = "odp"
            Else
              .DriverName = "omda"
            End If
          Else
            .DriverName = ""
          End If

      End Select

    End With

    Return xBaseInfo

  End Function

  ''' <summary>
  ''' Affiche l'écran de connexion à la base "source" et établir la connexion à cette base
  ''' </summary>
  Public Function Connexion_Source_Base_Interactif(p_flag_Ouvrir_Picker As Boolean) As Boolean

    Dim xBaseInfo As claDataBaseInfo

    ' Form values are captured before the engine is created, so any field edited after this call
    ' is ignored until the next connection.
    xBaseInfo = Connexion_Construire_BaseInfo()

    ' This replaces _oBaseERP and copies the currently checked cubes into it, so
    ' _Liste_Cubes_Coches must already be loaded at this point.
    Connexion_Initialiser_Base_Source(xBaseInfo, g_WinUser.Id_Env)

    lbl_Progression.Text = _oBaseERP.Text_Attente_Connexion

    ' Lets the waiting label repaint before the blocking connection call.
    Application.DoEvents()

    Cursor.Current = Cursors.WaitCursor

    Connexion_Source_Base_Interactif = _oBaseERP.Connexion(xBaseInfo)

    If Connexion_Source_Base_Interactif Then
      ' With no company code typed, the picker is offered only when the caller allows it.
      ' Otherwise the empty code is passed on to Initialiser_Societe_et_Environnement_ERP below.
      If String.IsNullOrEmpty(txt_CodSocieteERP.BoxText) Then
        If p_flag_Ouvrir_Picker Then
          Connexion_Source_Base_Interactif = Action_Ouvrir_Picker_Societe_ERP()
        End If
      End If
    End If

    If Connexion_Source_Base_Interactif Then
      Connexion_Source_Base_Interactif = _oBaseERP.Initialiser_Societe_et_Environnement_ERP(txt_CodSocieteERP.BoxText)
      ' A failure with Code_Societe_ERP equal to "?" is treated as an unknown company, which gives
      ' the user one more chance through the picker and one retry of the initialisation.
      If Not Connexion_Source_Base_Interactif AndAlso _oBaseERP.Code_Societe_ERP = "?" Then
        If p_flag_Ouvrir_Picker Then
          Connexion_Source_Base_Interactif = Action_Ouvrir_Picker_Societe_ERP()
          If Connexion_Source_Base_Interactif Then
            Connexion_Source_Base_Interactif = _oBaseERP.Initialiser_Societe_et_Environnement_ERP(txt_CodSocieteERP.BoxText)
          End If
        End If
      End If

    End If

    If Connexion_Source_Base_Interactif Then
      ' The database version is checked only after the company is resolved, and only a fully
      ' validated connection loads the cube panels.
      Connexion_Source_Base_Interactif = _oBaseERP.Controler_Version_Base(g_AppLayer.Registry_Version_Base_Cube)
    End If

    If Connexion_Source_Base_Interactif Then
      Formulaire_Charger_Panneaux_Cubes() ' Nécessite que le log soit correctement initialisé.
      Charger_Configuration_Cubes()       ' Nécessite que _oBaseERP soit instancié avec le bon ID_Env
    End If

    ' Every failure, at whatever step, closes the engine and reports its ErrorMsg; _oBaseERP stays
    ' assigned after Terminate, so its message is still readable here.
    If Not Connexion_Source_Base_Interactif Then

      Deconnexion_Base_Source()

      Dim xTitreMsg As String = g_Local.GetText(Asy.IdRes, "_#0202", "Connexion")

      f_AffMsg(_oBaseERP.ErrorMsg, MsgBoxStyle.Critical, xTitreMsg)

    End If

    lbl_Progression.Text = ""
    lbl_Message_Progression.Text = ""

    Cursor.Current = Cursors.Default

  End Function

  ''' <summary>
  ''' Affiche l'écran de connexion à la base consolidée et établir la connexion à cette base
  ''' </summary>
  Public Function Connexion_Source_Base_Consolidee_Interactif() As Boolean

    Dim xBaseInfo As claDataBaseInfo
    Dim xFlagResult As Boolean
    Dim xLibErr As String
    Dim xTitreErr As String

    ' Consolidation is refused outright for any environment other than 1, before an engine is
    ' created or the cube list is touched.
    If g_WinUser.Id_Env <> 1 Then
      xLibErr = g_Local.GetText(Asy.IdRes, "_#1492", "La connexion à une base cliente de consolidation n'est possible que pour un utilisateur affecté à l'environnement de consolidation.")
      xTitreErr = g_Local.GetText(Asy.IdRes, "_#1491", "Connexion refusée")
      f_AffMsg(xLibErr, MsgBoxStyle.Critical, xTitreErr)
      Return False
    End If

    xBaseInfo = Connexion_Construire_BaseInfo()

    ' The environment id is forced to 1 rather than taken from the user, which matches the check
    ' above.
    Connexion_Initialiser_Base_Source(xBaseInfo, 1)

    lbl_Progression.Text = _oBaseERP.Text_Attente_Connexion

    Application.DoEvents()

    Cursor.Current = Cursors.WaitCursor

    ' The cast relies on Connexion_Initialiser_Base_Source having created a claAppBaseCubePass;
    ' that holds when the form source is "passerelle" or "passerelle_conso".
    xFlagResult = CType(_oBaseERP, claAppBaseCubePass).Connexion_Consolidation(xBaseInfo)

    If xFlagResult Then
      xFlagResult = _oBaseERP.Controler_Version_Base(g_AppLayer.Registry_Version_Base_Cube)
    End If

    If xFlagResult Then
      ' The environment label is read only after the version check passes, which is the reverse of
      ' the batch consolidation order.
      xFlagResult = CType(_oBaseERP, claAppBaseCubePass).Lire_Libelle_Environnement()
    End If

    If xFlagResult Then
      ' The consolidated cube list is written to the registry before the panels and cube
      ' configuration are loaded, so that the loaders below see the flags just stored.
      Sauver_Liste_Cubes_Base_Consolidee() ' Pour charger la table TT_Env_Param avec le registre et faire une erreur dans cette fonction
      Formulaire_Charger_Panneaux_Cubes_Base_Consolidee() ' Nécessite que le log soit correctement initialisé.
      Charger_Configuration_Cubes()       ' Nécessite que _oBaseERP soit instancié avec le bon ID_Env
    End If

    If Not xFlagResult Then

      Deconnexion_Base_Source()

      Dim xTitreMsg As String = g_Local.GetText(Asy.IdRes, "_#0202", "Connexion")

      f_AffMsg(_oBaseERP.ErrorMsg, MsgBoxStyle.Critical, xTitreMsg)

    End If

    lbl_Progression.Text = ""

    Cursor.Current = Cursors.Default

    Return xFlagResult

  End Function


  ''' <summary>
  ''' Affiche l'écran de connexion à la source fichiers et établir la connexion à cette source
  ''' </summary>
  Public Function Connexion_Source_Fichiers_Interactif(p_DemandeRequete As eDemandeRequeteSQL) As Boolean

    Dim xBaseInfo As claDataBaseInfo

    xBaseInfo = Connexion_Construire_BaseInfo()

    Connexion_Initialiser_Base_Source(xBaseInfo, g_WinUser.Id_Env)

    lbl_Progression.Text = _oBaseERP.Text_Attente_Connexion

    Application.DoEvents()

    Cursor.Current = Cursors.WaitCursor

    Connexion_Source_Fichiers_Interactif = _oBaseERP.Connexion(xBaseInfo)

    ' When a SQL request is pending (anything other than None), only the connection result is
    ' returned, and no import or form layout takes place.
    If Connexion_Source_Fichiers_Interactif And p_DemandeRequete = eDemandeRequeteSQL.None Then
      ' The import result overwrites the connection result, but the layout and parameter loading
      ' below still run even if the import fails.
      Connexion_Source_Fichiers_Interactif = Source_Fichiers_Importer_Interactif(xBaseInfo, True)
      Formulaire_Agencer_Source()
      Charger_Configuration_Parametres()
    End If

    If Not Connexion_Source_Fichiers_Interactif Then

      Deconnexion_Base_Source()

      Dim xTitreMsg As String = g_Local.GetText(Asy.IdRes, "_#0202", "Connexion")

      ' File errors are traced in the bag and shown through the file-source display rather than a
      ' message box.
      _oBag.AddTrace(_oBaseERP.ErrorMsg)
      Source_Fichiers_Afficher_Erreur(_oBaseERP.ErrorMsg)

    End If

    lbl_Progression.Text = ""
    lbl_Message_Progression.Text = ""

    Cursor.Current = Cursors.Default

  End Function


  ''' <summary>
  ''' Unattended variant: every setting comes from the registry and no picker is ever opened.
  ''' Missing keys fall back to source "prileza", engine "ora" and database "atlas".
  ''' </summary>
  Private Function Connexion_Source_Base_ou_Fichiers_Batch() As Boolean

    ' Nothing is read from the form here; every value comes from the registry, so the last saved
    ' configuration determines the source.
    Dim xBaseInfo As New claDataBaseInfo
    Dim xIdEnvERP As String
    Dim xFlagResult As Boolean

    With xBaseInfo
      .Source = _App_cube.Registre_ReadKey_Env("ERP", "prileza", False)
      .Moteur = _App_cube.Registre_ReadKey_Env("Moteur", "ora", False)

      .DataSourceName = _App_cube.Registre_ReadKey_Env("DataSourceName", "", False)
      .DataBaseName = _App_cube.Registre_ReadKey_Env("DataBaseName", "atlas", False)
      .DriverName = _App_cube.Registre_ReadKey_Env("DriverName", "", False)
      .Login = _App_cube.Registre_ReadKey_Env("Login", "", False)
      .Password = _App_cube.Registre_ReadKey_Env("Password", "", True)

      ' File settings are read only for the file source, and the shared file-type dictionary is
      ' positioned on them before the engine is created.
      If .Source = "fichier" Then
        .FileType = _App_cube.Registre_ReadKey_Env("DataSourceFileType", "xlsx", False)
        .FileSeparator = _App_cube.Registre_ReadKey_Env("DataSourceFileSeparator", "", False)
        .Folder = _App_cube.Registre_ReadKey_Env("DataSourceFolder", String.Empty, False)
        _dicTypeFichier.Select(.FileType, .FileSeparator)
      End If

    End With

    ' The company code comes from the registry rather than the form, and a missing code is passed
    ' on as "".
    xIdEnvERP = _App_cube.Registre_ReadKey_Env("CodSocieteERP", "", False)

    Connexion_Initialiser_Base_Source(xBaseInfo, g_WinUser.Id_Env)

    ' Steps run in a fixed order: connect, resolve the company, import the data, then check the
    ' base version, and each step runs only if the previous one succeeded.
    xFlagResult = _oBaseERP.Connexion(xBaseInfo)

    If xFlagResult Then
      xFlagResult = _oBaseERP.Initialiser_Societe_et_Environnement_ERP(xIdEnvERP)
    End If

    If xFlagResult Then
      xFlagResult = _oBaseERP.Importer_Source_Donnees(xBaseInfo, True)
    End If

    If xFlagResult Then
      xFlagResult = _oBaseERP.Controler_Version_Base(g_AppLayer.Registry_Version_Base_Cube)
    End If

    If Not xFlagResult Then
      Deconnexion_Base_Source()
      ' Batch errors still open a message box, but with an empty title.
      f_AffMsg(_oBaseERP.ErrorMsg, MsgBoxStyle.Critical, "")
    End If

    Return xFlagResult

  End Function

  ''' <summary>
  ''' Batch counterpart of the consolidation connection. The server and database come from the
  ''' registry, while the credentials come from application settings, and the same environment-1
  ''' restriction applies.
  ''' </summary>
  Private Function Connexion_Source_Base_Consolidee_Batch() As Boolean

    Dim xBaseInfo As New claDataBaseInfo
    Dim xFlagResult As Boolean

    If g_WinUser.Id_Env <> 1 Then
      Dim xLibErr As String = g_Local.GetText(Asy.IdRes, "_#1492", "La connexion à une base cliente de consolidation n'est possible que pour un utilisateur affecté à l'environnement de consolidation.")
      Dim xTitreErr As String = g_Local.GetText(Asy.IdRes, "_#1491", "Connexion refusée")
      f_AffMsg(xLibErr, MsgBoxStyle.Critical, xTitreErr)
      Return False
    End If

    ' The source and engine are fixed to the consolidation gateway over "sql", so the constructor
    ' below always creates a claAppBaseCubePass and the casts further down hold.
    xBaseInfo.Source = "passerelle_conso"
    xBaseInfo.Moteur = "sql"
    xBaseInfo.DataSourceName = _App_cube.Registre_ReadKey_Env("DataSourceName", "", False)
    xBaseInfo.DataBaseName = _App_cube.Registre_ReadKey_Env("DataBaseName", "atlas", False)
    xBaseInfo.Login = My.Settings.PasserelleUserId
    xBaseInfo.Password = My.Settings.PasserelleConsoPassword

    Connexion_Initialiser_Base_Source(xBaseInfo, 1)

    xFlagResult = CType(_oBaseERP, claAppBaseCubePass).Connexion_Consolidation(xBaseInfo)

    If xFlagResult Then
      ' Here the environment label is read before the version check, and a failure of either step
      ' skips the cube loading.
      xFlagResult = CType(_oBaseERP, claAppBaseCubePass).Lire_Libelle_Environnement()
    End If

    If xFlagResult Then
      xFlagResult = _oBaseERP.Controler_Version_Base(g_AppLayer.Registry_Version_Base_Cube)
    End If

    If xFlagResult Then
      Sauver_Liste_Cubes_Base_Consolidee() ' Pour charger la table TT_Env_Param avec le registre et faire une erreur dans cette fonction
      Formulaire_Charger_Panneaux_Cubes_Base_Consolidee() ' Nécessite que le log soit correctement initialisé.
      Charger_Configuration_Cubes()       ' Nécessite que _oBaseERP soit instancié avec le bon ID_Env
    End If

    If Not xFlagResult Then
      Deconnexion_Base_Source()
      f_AffMsg(_oBaseERP.ErrorMsg, MsgBoxStyle.Critical, "")
    End If

    Return xFlagResult

  End Function

  ''' <summary>
  ''' Pré-initialise la base source selon le type de source.
  ''' </summary>
  Private Sub Connexion_Initialiser_Base_Source(p_BaseInfo As claDataBaseInfo, p_ID_Env As Integer)

    ' Each call replaces _oBaseERP with a new object. "fichier" selects the file engine, either
    ' gateway value selects the gateway engine, and any other value, such as an ERP name read from
    ' the registry, is passed to the generic ERP engine as its source.
    Select Case p_BaseInfo.Source
      Case "fichier"
        _oBaseERP = New claAppBaseCubeFichier(_oBag, p_ID_Env)

      Case "passerelle", "passerelle_conso"
        _oBaseERP = New claAppBaseCubePass(_oBag, p_ID_Env)

      Case Else
        _oBaseERP = New claAppBaseCubeERP(_oBag, p_ID_Env, p_BaseInfo.Source)

    End Select

    ' The engine's configured-cube table is refilled right away, so a new engine never starts with
    ' the cube list of the previous one.
    Charger_Liste_Cubes_depuis_Base_Source()

  End Sub

  Public Sub Deconnexion_Base_Source()

    ' Safe to call before any connection; once an engine exists it is terminated but not released,
    ' so later calls can still read its ErrorMsg.
    If _oBaseERP IsNot Nothing Then
      Call _oBaseERP.Terminate()
    End If

  End Sub

  Private Sub Charger_Liste_Cubes_depuis_Base_Source()

    Dim xRow_CubeInfo As dsCubeSchema.dtCubeInfoRow
    Dim xTypeCube As eTypeCube

    ' The table is cleared first so that repeated calls never produce duplicate rows.
    _oBaseERP.dt_CubeInfoConfigures.Rows.Clear()

    For Each xTypeCube In _Liste_Cubes_Coches
      ' Each checked cube's row is taken from the licence table and copied into the engine's own
      ' table.
      xRow_CubeInfo = claAppCubeProvider.dt_CubeInfoLicence.FindByTypeCube(xTypeCube)
      _oBaseERP.dt_CubeInfoConfigures.ImportRow(xRow_CubeInfo)
    Next

  End Sub

  Private Sub Charger_Liste_Cubes_Base_Consolidee_depuis_Registre()

    Dim xRow_CubeInfo As dsCubeSchema.dtCubeInfoRow
    Dim xTypeCube As eTypeCube
    Dim xNomCube As String
    Dim xFlgConso As Boolean

    _Liste_Cubes_Conso = New List(Of eTypeCube)
    ' Rebuilds the consolidation list from registry flags named after the enum member, so a cube
    ' type named X is read from key "XConsolider". The default "False" leaves cubes without a key
    ' out.
    For Each xTypeCube In g_WinUser.Liste_Cube_User

      xRow_CubeInfo = claAppCubeProvider.dt_CubeInfoLicence.FindByTypeCube(xTypeCube)

      xNomCube = System.Enum.GetName(GetType(eTypeCube), xRow_CubeInfo.TypeCube)
      ' CBool accepts "True" or "False" text; any other stored value would raise an exception
      ' here.
      xFlgConso = CBool(_App_cube.Registre_ReadKey_Env(xNomCube & "Consolider", "False", False))

      If xFlgConso Then
        _Liste_Cubes_Conso.Add(CType(xRow_CubeInfo.TypeCube, eTypeCube))
      End If

    Next

  End Sub

  Private Sub Charger_Liste_Cubes_Coches_depuis_Registre()

    Dim xRow_CubeInfo As dsCubeSchema.dtCubeInfoRow
    Dim xTypeCube As eTypeCube
    Dim xNomCube As String
    Dim xFlgSynchro As Boolean

    ' The synchro and clear lists are reset to empty here and are only refilled later by the
    ' processing loaders.
    _Liste_Cubes_Coches = New List(Of eTypeCube)
    _Liste_Cubes_Synchro = New List(Of eTypeCube)
    _Liste_Cubes_Vider = New List(Of eTypeCube)

    For Each xTypeCube In g_WinUser.Liste_Cube_User

      xRow_CubeInfo = claAppCubeProvider.dt_CubeInfoLicence.FindByTypeCube(xTypeCube)

      xNomCube = System.Enum.GetName(GetType(eTypeCube), xRow_CubeInfo.TypeCube)
      ' Only the "<name>Synchroniser" flag decides whether a cube starts checked.
      xFlgSynchro = CBool(_App_cube.Registre_ReadKey_Env(xNomCube & "Synchroniser", "False", False))

      If xFlgSynchro Then
        _Liste_Cubes_Coches.Add(CType(xRow_CubeInfo.TypeCube, eTypeCube))
      End If

    Next

  End Sub

  Private Sub Charger_Liste_Cubes_Coches_depuis_Formulaire()

    Dim xCtl As CtlPanelChkButton
    Dim xTypeCube As eTypeCube

    _Liste_Cubes_Coches = New List(Of eTypeCube)
    _Liste_Cubes_Synchro = New List(Of eTypeCube)
    _Liste_Cubes_Vider = New List(Of eTypeCube)

    ' The freeze token keeps panel events from reacting while the list is read, and it is released
    ' with the same token below.
    Formulaire_Geler(eJetonGelFormulaire.Chargement_Liste_Cubes)

    ' Activation des cubes requis par dépendance
    Formulaire_Forcer_Cubes_Parent()

    ' Every control in the panel is expected to be a CtlPanelChkButton, otherwise the implicit
    ' cast in this loop throws.
    For Each xCtl In flp_Synchro_Cubes.Controls

      ' A checked box whose checkbox has been deactivated is not counted.
      If xCtl.CheckBox_Active AndAlso xCtl.CheckBox.Checked Then

        xTypeCube = CType(xCtl.Id, eTypeCube)
        _Liste_Cubes_Coches.Add(xTypeCube)

      End If

    Next

    Formulaire_Degeler(eJetonGelFormulaire.Chargement_Liste_Cubes)

  End Sub

  ''' <summary>
  ''' La liste des cubes à synchroniser doit être chargée depuis le formulaire et au moment où l'opération synchro est lancée.
  ''' Entre deux, l'utilisateur peut changer la liste des cubes.
  ''' </summary>
  Private Sub Charger_Liste_Cubes_Traitement_Synchro()

    Dim xRow_CubeInfo As dsCubeSchema.dtCubeInfoRow
    Dim xLibErreur As String
    Dim xTypeCube As eTypeCube

    ' Both lists are rebuilt from _Liste_Cubes_Coches, and _Liste_Cubes_Vider always stays empty
    ' here.
    _Liste_Cubes_Synchro = New List(Of eTypeCube)
    _Liste_Cubes_Vider = New List(Of eTypeCube)

    For Each xTypeCube In _Liste_Cubes_Coches

      xRow_CubeInfo = claAppCubeProvider.dt_CubeInfoLicence.FindByTypeCube(xTypeCube)

      ' Only root cubes (TypeCubeParent = 0) are queued, so a child cube is never queued by this
      ' loader.
      If xRow_CubeInfo.TypeCubeParent = 0 Then
        If _oBaseERP.Controler_Version_Cube(xRow_CubeInfo) Then
          _Liste_Cubes_Synchro.Add(CType(xRow_CubeInfo.TypeCube, eTypeCube))
        Else
          xLibErreur = g_Local.GetText(Asy.IdRes, "_#2011", "Vérification de la version du cube %1", xRow_CubeInfo.NomCube)
          f_AffMsg(_oBaseERP.ErrorMsg, MsgBoxStyle.Critical, xLibErreur)
        End If
      End If

    Next

  End Sub

  Private Sub Charger_Liste_Cubes_Traitement_Synchro_Base_Consolidee()

    Dim xRow_CubeInfo As dsCubeSchema.dtCubeInfoRow
    Dim xTypeCube As eTypeCube

    _Liste_Cubes_Synchro = New List(Of eTypeCube)
    _Liste_Cubes_Vider = New List(Of eTypeCube)

    ' Unlike the standard loader, every checked cube is queued, with no parent filter and no
    ' version check.
    For Each xTypeCube In _Liste_Cubes_Coches

      xRow_CubeInfo = claAppCubeProvider.dt_CubeInfoLicence.FindByTypeCube(xTypeCube)
      _Liste_Cubes_Synchro.Add(CType(xRow_CubeInfo.TypeCube, eTypeCube))

    Next

  End Sub

  Private Sub Sauver_Liste_Cubes_Base_Consolidee()

    ' The consolidated list comes from the gateway engine, filtered by the user's cubes, and
    ' requires _oBaseERP to be a claAppBaseCubePass.
    _Liste_Cubes_Conso = CType(_oBaseERP, claAppBaseCubePass).Charger_Liste_Cubes_Consolides(g_WinUser.Liste_Cube_User)

    Dim xEstConsolide As Boolean

    ' Every user cube gets an explicit True or False flag. ToString gives the same enum name that
    ' the registry reader builds, so the "<name>Consolider" keys match.
    For Each xTypeCube In g_WinUser.Liste_Cube_User
      xEstConsolide = _Liste_Cubes_Conso.Contains(xTypeCube)
      _App_cube.Registre_WriteKey_Env(xTypeCube.ToString & "Consolider", xEstConsolide, False)
    Next

  End Sub


#End Region

#Region "Chargement Config"

  ''' <summary>
  ''' Charger la connexion source "moteur de base", le type de fichier
  ''' et les cubes pour chaque utilisateur
  ''' </summary>
  Private Sub Charger_Configuration_Generale()

    ' Nothing is loaded until a cube object exists, because all the registry reads go through
    ' _App_cube.
    If _App_cube IsNot Nothing Then

      cbo_SourceDonnees.SelectKey(_Type_Client_Source)

      ' The engine combo is filled before the base branch selects a key in it.
      Formulaire_Charger_Combo_Moteurs()

      If _Type_Client_Source = "fichier" Then
        Charger_Configuration_Source_Fichiers()
      Else
        Charger_Configuration_Source_Base()
      End If

    End If

  End Sub

  ''' <summary>
  ''' Charger la connexion à la source de type fichier vers le cube
  ''' </summary>
  Private Sub Charger_Configuration_Source_Fichiers()

    Dim xType As String
    Dim xSeparator As String
    Dim xSelectedType As Integer

    ' Réinitialiser toutes les valeurs
    txt_CodSocieteERP.BoxText = String.Empty
    txt_IdEnvERP.BoxText = String.Empty
    txt_Datasourcename.BoxText = String.Empty
    txt_Databasename.BoxText = String.Empty
    txt_Login.BoxText = String.Empty
    txt_Password.BoxText = String.Empty
    txt_SourceDonnees_Passerelle.BoxText = String.Empty
    txt_Lib_Env_Consolide.BoxText = String.Empty
    rad_Oracle_Driver_omda.Checked = True

    ' Lire et sélectionner le type de fichier
    xType = _App_cube.Registre_ReadKey_Env("DataSourceFileType", "xlsx", False)
    xSeparator = _App_cube.Registre_ReadKey_Env("DataSourceFileSeparator", "", False)
    _dicTypeFichier.Select(xType, xSeparator)

    ' The combo is positioned from the dictionary entry chosen by type and separator, so an
    ' unknown pair falls back to whatever Select leaves selected.
    xSelectedType = CInt(_dicTypeFichier.SelectedItem.Id)
    cbo_TypeFichier.SelectKey(xSelectedType)

    txt_DossierSource.BoxText = _App_cube.Registre_ReadKey_Env("DataSourceFolder", String.Empty, False)

  End Sub

  ''' <summary>
  ''' Charger la connexion à la source de type base vers le cube
  ''' </summary>
  Private Sub Charger_Configuration_Source_Base()

    Dim xMoteur As String
    Dim xDriverName As String = ""

    xMoteur = _App_cube.Registre_ReadKey_Env("Moteur", String.Empty, False)

    ' A missing engine means first use, so the defaults are Oracle with the omda driver and the
    ' stored DriverName is ignored.
    If String.IsNullOrEmpty(xMoteur) Then
      xMoteur = "ora"
      xDriverName = "omda"
    Else
      xDriverName = _App_cube.Registre_ReadKey_Env("DriverName", "", False)
    End If

    cbo_Moteur.SelectKey(xMoteur)

    txt_CodSocieteERP.BoxText = _App_cube.Registre_ReadKey_Env("CodSocieteERP", "", False)
    txt_IdEnvERP.BoxText = _App_cube.Registre_ReadKey_Env("IdEnvERP", "", False)
    txt_Lib_Env_Consolide.BoxText = _App_cube.Registre_ReadKey_Env("LibEnvDistant", "", False)
    txt_Datasourcename.BoxText = _App_cube.Registre_ReadKey_Env("DataSourceName", "", False)
    txt_Databasename.BoxText = _App_cube.Registre_ReadKey_Env("DataBaseName", "atlas", False)
    txt_Login.BoxText = _App_cube.Registre_ReadKey_Env("Login", "", False)
    ' Password is the only key here read with the third argument set to True, and it is written
    ' the same way in Sauver_Configuration_Source_Base.
    txt_Password.BoxText = _App_cube.Registre_ReadKey_Env("Password", "", True)
    Formulaire_Set_SourceDonnees_Passerelle(_App_cube.Registre_ReadKey_Env("ERPPasserelle", "", False))

    ' The stored driver is honoured only for Oracle; any other engine leaves the omda radio
    ' checked.
    If xMoteur = "ora" Then
      If xDriverName = "odp" Then
        rad_Oracle_Driver_odp.Checked = True
      Else
        rad_Oracle_Driver_omda.Checked = True
      End If
    Else
      rad_Oracle_Driver_omda.Checked = True
    End If

    ' The file controls are reset so that a database configuration leaves no file type or folder
    ' behind.
    cbo_TypeFichier.SelectedIndex = 0
    txt_DossierSource.BoxText = String.Empty

  End Sub

  Private Sub Charger_Configuration_Cubes()

    If _App_cube IsNot Nothing Then

      Dim xCtl As CtlPanelChkButton
      Dim xTypeCube As eTypeCube

      ' Each panel control carries its cube type in Id, and a fresh cube object is created for it
      ' to read that cube's own configuration.
      Formulaire_Geler(eJetonGelFormulaire.Chargement_Liste_Cubes)

      For Each xCtl In flp_Synchro_Cubes.Controls

        xTypeCube = CType(xCtl.Id, eTypeCube)

        ' _App_cube is reassigned on each pass, so after the loop it holds the cube created for
        ' the last panel.
        _App_cube = ReflexCube.claAppCubeProvider.NewCube(_oBag, xTypeCube, False, False)
        xCtl.Enabled = True

        ' Si la config des cubes est stockée en base, personne n'est habilité à initialiser le cube en local
        If _App_cube.Config_DepuisTablesCRM Then
          xCtl.Deactivate_Checkbox()
          xCtl.Deactivate_Button2()
          xCtl.Deactivate_Button3()
        Else

          ' Check states mirror _Liste_Cubes_Coches, so that list must be loaded before this
          ' method is called.
          If _Liste_Cubes_Coches.Contains(xTypeCube) Then
            xCtl.CheckBox.Checked = True
          Else
            xCtl.CheckBox.Checked = False
          End If

          ' Il ne peut y avoir d'initialisation autre qu'en local. Donc, si c'est un fils, il n'a pas droit à l'init autre qu'en local
          If _App_cube.Info.TypeCubeParent <> eTypeCube.Aucun Then
            xCtl.Deactivate_Button3()
          End If

        End If

        ' The warning image on Button2 is set or cleared on every pass, so a restriction that was
        ' removed no longer shows.
        If Tester_Presence_Restriction(xTypeCube) Then
          xCtl.Button2.Image = My.Resources.resImages.Warning
        Else
          xCtl.Button2.Image = Nothing
        End If

      Next

      ' Parents are forced on again after the check states are restored, so that dependencies stay
      ' consistent.
      Formulaire_Forcer_Cubes_Parent()

      Formulaire_Degeler(eJetonGelFormulaire.Chargement_Liste_Cubes)

    End If

  End Sub

  Private Sub Charger_Configuration_Parametres()

    ' The currency defaults to "€" when the registry has no value.
    txt_Devise.BoxText = _App_cube.Registre_ReadKey_Env("Devise", "€", False)

    flp_Parametres.Charger_Configuration(_App_cube)

  End Sub

  Private Sub Charger_Parametres_Depuis_ERP()

    ' Devise en fonction des paramétrages dans l'environnement ERP
    If _oBaseERP.Get_Libelle_Parametre(eParametreERP.AbreviationDevise, 0) Then
      ' A label longer than five characters is replaced by "€"; otherwise it is kept, except that
      ' "EUR" becomes "€". For example "USD" stays "USD". When the lookup fails the field keeps
      ' its current value.
      If _oBaseERP.ParametreLibelle.Length > 5 Then
        txt_Devise.BoxText = "€"
      Else
        txt_Devise.BoxText = _oBaseERP.ParametreLibelle
        If txt_Devise.BoxText = "EUR" Then
          txt_Devise.BoxText = "€"
        End If
      End If
    End If

    flp_Parametres.Charger_Parametres_Depuis_ERP(_oBaseERP)

  End Sub


#End Region

#Region "Sauvegarde Config"

  Private Sub Sauver_Configuration_Generale()

    If _App_cube IsNot Nothing Then

      Dim xBaseInfo As claDataBaseInfo

      ' Info sur la source "base ERP / fichier / consolidante"
      xBaseInfo = Connexion_Construire_BaseInfo()

      ' Infos sur la source fichier
      If xBaseInfo.Source = "fichier" Then
        Sauver_Configuration_Source_Fichiers(xBaseInfo)

        ' Infos sur la source base
      Else
        Sauver_Configuration_Source_Base(xBaseInfo)
      End If

      ' The consolidation gateway writes the base keys first and then its two extra keys.
      If xBaseInfo.Source = "passerelle_conso" Then
        Sauver_Configuration_Supplement_Source_Base_Condolidee()
      End If

      ' The form input is captured after the registry write.
      Formulaire_Photographier_Saisie()

      ' These keys are deleted on every save, so older connection settings never remain next to
      ' the current ones.
      _App_cube.Registre_DeleteKey_Env("ServerName")
      _App_cube.Registre_DeleteKey_Env("ServiceName")

      _App_cube.Registre_DeleteKey_Env("HostName")
      _App_cube.Registre_DeleteKey_Env("ClientLocale")
      _App_cube.Registre_DeleteKey_Env("DataBaseLocale")

    End If

  End Sub

  Private Sub Sauver_Configuration_Source_Fichiers(p_BaseInfo As claDataBaseInfo)

    _App_cube.Registre_WriteKey_Env("ERP", p_BaseInfo.Source, False)
    _App_cube.Registre_WriteKey_Env("DataSourceFileType", p_BaseInfo.FileType, False)
    _App_cube.Registre_WriteKey_Env("DataSourceFileSeparator", p_BaseInfo.FileSeparator, False)
    _App_cube.Registre_WriteKey_Env("DataSourceFolder", p_BaseInfo.Folder, False)

    ' File sources always store the fixed company code "RFX", while all database-only keys are
    ' removed.
    _App_cube.Registre_WriteKey_Env("CodSocieteERP", "RFX", False)

    _App_cube.Registre_DeleteKey_Env("Moteur")
    _App_cube.Registre_DeleteKey_Env("DriverName")
    _App_cube.Registre_DeleteKey_Env("DataSourceName")
    _App_cube.Registre_DeleteKey_Env("DataBaseName")
    _App_cube.Registre_DeleteKey_Env("Login")
    _App_cube.Registre_DeleteKey_Env("Password")
    _App_cube.Registre_DeleteKey_Env("IdEnvERP")
    _App_cube.Registre_DeleteKey_Env("ERPPasserelle")


  End Sub

  Private Sub Sauver_Configuration_Source_Base(p_BaseInfo As claDataBaseInfo)

    ' Saving a database source writes the form's company and environment codes, plus the current
    ' gateway source value.
    _App_cube.Registre_WriteKey_Env("ERP", p_BaseInfo.Source, False)
    _App_cube.Registre_WriteKey_Env("Moteur", p_BaseInfo.Moteur, False)
    _App_cube.Registre_WriteKey_Env("DriverName", p_BaseInfo.DriverName, False)
    _App_cube.Registre_WriteKey_Env("DataSourceName", p_BaseInfo.DataSourceName, False)
    _App_cube.Registre_WriteKey_Env("DataBaseName", p_BaseInfo.DataBaseName, False)
    _App_cube.Registre_WriteKey_Env("Login", p_BaseInfo.Login, False)
    _App_cube.Registre_WriteKey_Env("Password", p_BaseInfo.Password, True)
    _App_cube.Registre_WriteKey_Env("CodSocieteERP", txt_CodSocieteERP.BoxText, False)
    _App_cube.Registre_WriteKey_Env("IdEnvERP", txt_IdEnvERP.BoxText, False)
    _App_cube.Registre_WriteKey_Env("ERPPasserelle", _SourceDonnees_Passerelle, False)

    ' File keys are removed; the batch path reads them only when the stored source is "fichier".
    _App_cube.Registre_DeleteKey_Env("DataSourceFileType") ' flag utilisé lors des transfert de registre inter-versions
    _App_cube.Registre_DeleteKey_Env("DataSourceFileSeparator")
    _App_cube.Registre_DeleteKey_Env("DataSourceFolder")

  End Sub

  Private Sub Sauver_Configuration_Supplement_Source_Base_Condolidee()

    ' The distant environment id is taken from the current user.
    _App_cube.Registre_WriteKey_Env("IdEnvDistant", CStr(g_WinUser.Id_Env), False)
    _App_cube.Registre_WriteKey_Env("LibEnvDistant", txt_Lib_Env_Consolide.BoxText, False)

  End Sub

  Private Sub Sauver_Configuration_Supplement_Source_Passerelle()

    ' The gateway configuration date is stored as an ISO text string rather than a
    ' locale-formatted one.
    _App_cube.Registre_WriteKey_Env("DateConfigCube_Passerelle", CalreVo.Kernel.DateTimeTools.DateTimeToISO(_oBaseERP.Date_Config_Cube_Passerelle), False)

  End Sub

#End Region

End Class
