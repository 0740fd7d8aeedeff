Imports System.IO
Imports ReflexClient.Common
Imports ReflexClient.AppLayer
Imports ReflexCube

''' <summary>
''' Copies a cube configuration between the environment's registry and an XML file, or from a
''' gateway (passerelle) base into the environment's registry. It also copies the consolidation
''' codes to and from an XML file.
''' </summary>
''' <remarks>
''' The configuration is the set of registry keys written under the environment by
''' Registre_WriteKey_Env ("\&lt;id_env&gt;\..."). The selection depends on the cube type:
''' <list type="bullet">
''' <item>0: the generic measures and groups shared by every cube (env_&lt;id&gt;_mesure_gen_spe,
''' env_&lt;id&gt;_mesure_calc_gen_spe, env_&lt;id&gt;_groupe_gen_spe).</item>
''' <item>999 or eTypeCube.Global: every key of the environment except the generic measures.</item>
''' <item>Any other type: the keys of that cube, named after its type ("cubeDevisSynchroniser") or
''' after its abbreviation (env_&lt;id&gt;_axe_conf_&lt;abr&gt;, ..._mesure_conf_, _mesure_erp_,
''' _mesure_typ_spe_, _mesure_ext_spe_, _mesure_calc_, _groupe_typ_spe_).</item>
''' </list>
''' The file is a dsRegistre0 (cle, valeur) with keys relative to the environment; the
''' environment number inside a key is written as {env} so that the file can be imported into
''' another environment. An import replaces the selected keys: those absent from the file are
''' deleted.
''' </remarks>
Public Class claWinCubeImportExport

    ''' <summary>Selects every cube except the generic measures ("Tous les cubes sauf (0)").</summary>
    Public Const TousLesCubes As Integer = 999

    ''' <summary>
    ''' Marks where the environment number was in a key stored in a file. For example,
    ''' env_3_mesure_conf_dev is exported as env_{env}_mesure_conf_dev, and importing it into
    ''' environment 7 gives env_7_mesure_conf_dev.
    ''' </summary>
    Private Const c_Jeton_Env As String = "{env}"

    ''' <summary>Connection keys of a source: a gateway import leaves them as they are.</summary>
    Private Shared ReadOnly c_Cles_Connexion As String() = {
        "erp", "moteur", "drivername", "datasourcename", "databasename", "login", "password",
        "codsocieteerp", "idenverp", "erppasserelle", "idenvdistant", "libenvdistant",
        "datasourcefiletype", "datasourcefileseparator", "datasourcefolder",
        "dateconfigcube_passerelle"}

    ''' <summary>
    ''' Supplies the user and environment (UserInfo.Id_Env), the batch flag and journal used by
    ''' f_AffMsg, and the context passed to every cube or consolidation object built here.
    ''' </summary>
    Private ReadOnly _oBag As claBag
    ''' <summary>
    ''' Each Boolean function clears this at its start and fills it when it returns False. The
    ''' dialog wrappers then display it through f_AffMsg.
    ''' </summary>
    Private _ErrorMsg As String = ""

    Public Sub New(ByVal p_oBag As claBag)
        _oBag = p_oBag
    End Sub

    ''' <summary>
    ''' Holds the message of the last failed operation, for callers that use the functions without
    ''' dialogs.
    ''' </summary>
    Public ReadOnly Property ErrorMsg As String
        Get
            Return _ErrorMsg
        End Get
    End Property

#Region "Configuration XML"

    ''' <summary>Asks for a file name, then exports the selected configuration into it.</summary>
    Public Sub Exporter_Config_XML(ByVal p_TypeCube As eTypeCube)
        ' The file name follows f_Nom_Selection: type 0 proposes config_cube_mesures.xml, 999 or
        ' Global proposes config_cube_tous.xml, and any other type uses its enum name. Cancelling
        ' the dialog leaves before any registry read.
        Dim l_Fichier As String
        Using dlg As New SaveFileDialog
            dlg.Filter = "XML (*.xml)|*.xml"
            dlg.FileName = "config_cube_" & f_Nom_Selection(p_TypeCube) & ".xml"
            dlg.Title = g_Local.GetText(Asy.IdRes, "", "Export de la configuration")
            If dlg.ShowDialog() <> DialogResult.OK Then Exit Sub
            l_Fichier = dlg.FileName
        End Using

        ' The wait cursor needs no Try because the function below catches its own exceptions, so
        ' the default cursor is always restored.
        Cursor.Current = Cursors.WaitCursor
        Dim l_Ok As Boolean = Exporter_Config_XML(p_TypeCube, l_Fichier)
        Cursor.Current = Cursors.Default

        If l_Ok Then
            f_AffMsg(g_Local.GetText(Asy.IdRes, "_#1012", "Export XML terminé.") & vbCr & vbCr & l_Fichier, MsgBoxStyle.Information)
        Else
            ' Each False return fills _ErrorMsg first, either in the Catch or in f_Cube when no
            ' cube can be built, so f_AffMsg has a message to show.
            f_AffMsg(_ErrorMsg, MsgBoxStyle.Critical)
        End If
    End Sub

    ''' <summary>Exports the selected configuration into the given file, without any dialog.</summary>
    Public Function Exporter_Config_XML(ByVal p_TypeCube As eTypeCube, ByVal p_Fichier As String) As Boolean
        ' Clears any message left by an earlier call, so ErrorMsg only describes this export.
        _ErrorMsg = ""
        Try
            ' The cube is used only to reach the environment's registry. Nothing means f_Cube
            ' could build no cube, and it has already set _ErrorMsg.
            Dim l_Cube As claAppCubeAbstract = f_Cube(p_TypeCube)
            If l_Cube Is Nothing Then Return False

            Dim l_Env As String = CStr(_oBag.UserInfo.Id_Env)
            ' The predicate is built once and then tested against keys relative to the
            ' environment, not against full registry paths.
            Dim l_Selection As Func(Of String, Boolean) = f_Selection(p_TypeCube, l_Cube, l_Env)

            Dim l_dsFichier As New dsRegistre0
            ' Reads every key under "\<env>\". f_Cle_Relative strips that prefix and returns
            ' Nothing for any other key, which is skipped.
            For Each l_row As dsRegistre0.crms_registreRow In f_Lire_Registre_Env(l_Cube, l_Env).crms_registre.Rows
                Dim l_Relative As String = f_Cle_Relative(l_row.cle, l_Env)
                If l_Relative Is Nothing OrElse Not l_Selection(l_Relative) Then Continue For
                Dim l_Nouvelle As dsRegistre0.crms_registreRow = l_dsFichier.crms_registre.Newcrms_registreRow()
                ' Swaps the local environment number for the token so the file can be imported
                ' into another environment.
                l_Nouvelle.cle = f_Cle_Vers_Fichier(l_Relative, l_Env)
                l_Nouvelle.valeur = f_Valeur(l_row)
                l_dsFichier.crms_registre.Addcrms_registreRow(l_Nouvelle)
            Next
            ' WriteXml writes the dataset to p_Fichier in one go. Any IO error reaches the Catch
            ' and the function returns False.
            l_dsFichier.WriteXml(p_Fichier)
            Return True
        Catch ex As Exception
            _ErrorMsg = g_Local.GetText(Asy.IdRes, "", "Echec de l'export XML de la configuration.") & vbCr & ex.Message
            Return False
        End Try
    End Function

    ''' <summary>Asks for a file, then imports the selected part of its configuration.</summary>
    Public Sub Importer_Config_XML(ByVal p_TypeCube As eTypeCube)
        Dim l_Fichier As String
        Using dlg As New OpenFileDialog
            dlg.Filter = "XML (*.xml)|*.xml"
            dlg.Title = g_Local.GetText(Asy.IdRes, "", "Import de la configuration")
            If dlg.ShowDialog() <> DialogResult.OK Then Exit Sub
            l_Fichier = dlg.FileName
        End Using

        ' Only Cancel stops here. The registry is not touched until the user confirms, because the
        ' import deletes selected keys that are absent from the file.
        If MsgBox(g_Local.GetText(Asy.IdRes, "", "La configuration actuelle sera remplacée par celle du fichier.") & vbCrLf &
                  g_Local.GetText(Asy.IdRes, "_#0878", "Confirmez-vous le lancement de ce traitement ?"),
                  CType(MsgBoxStyle.OkCancel + MsgBoxStyle.Question, MsgBoxStyle)) = MsgBoxResult.Cancel Then Exit Sub

        Cursor.Current = Cursors.WaitCursor
        Dim l_Ok As Boolean = Importer_Config_XML(p_TypeCube, l_Fichier)
        Cursor.Current = Cursors.Default

        If l_Ok Then
            f_AffMsg(g_Local.GetText(Asy.IdRes, "", "Import XML de la configuration terminé."), MsgBoxStyle.Information)
        Else
            f_AffMsg(_ErrorMsg, MsgBoxStyle.Critical)
        End If
    End Sub

    ''' <summary>Imports the selected part of the given file, without any dialog.</summary>
    Public Function Importer_Config_XML(ByVal p_TypeCube As eTypeCube, ByVal p_Fichier As String) As Boolean
        _ErrorMsg = ""
        Dim l_dsFichier As New dsRegistre0
        ' Reading the file has its own Try so that the message names the file. A read failure
        ' returns before any registry change.
        Try
            l_dsFichier.ReadXml(p_Fichier)
        Catch ex As Exception
            _ErrorMsg = g_Local.GetText(Asy.IdRes, "_#0181", "Echec de l'import XML de la configuration.") & vbCr &
                        g_Local.GetText(Asy.IdRes, "_#0179", "Fichier") & " : " & p_Fichier & vbCr & ex.Message
            Return False
        End Try

        Try
            Dim l_Cube As claAppCubeAbstract = f_Cube(p_TypeCube)
            If l_Cube Is Nothing Then Return False

            Dim l_Env As String = CStr(_oBag.UserInfo.Id_Env)
            Dim l_Selection As Func(Of String, Boolean) = f_Selection(p_TypeCube, l_Cube, l_Env)

            Dim l_Nouvelles As New Dictionary(Of String, String)
            For Each l_row As dsRegistre0.crms_registreRow In l_dsFichier.crms_registre.Rows
                ' Rows with no key are skipped before the typed accessor is used, since reading a
                ' DBNull through it would throw.
                If IsDBNull(l_row("cle")) Then Continue For
                ' The token is replaced before selecting, so the predicate sees keys with the
                ' local environment number, as in the registry.
                Dim l_Relative As String = f_Cle_Depuis_Fichier(l_row.cle, l_Env)
                If Not l_Selection(l_Relative) Then Continue For
                ' A key repeated in the file keeps its last value. The dictionary compares keys
                ' with case, while f_Remplacer_Selection compares them without it.
                l_Nouvelles(l_Relative) = f_Valeur(l_row)
            Next

            ' Deletes the selected registry keys the file lacks, then writes every collected key.
            f_Remplacer_Selection(l_Cube, l_Env, l_Selection, l_Nouvelles)
            Return True
        Catch ex As Exception
            _ErrorMsg = g_Local.GetText(Asy.IdRes, "_#0181", "Echec de l'import XML de la configuration.") & vbCr & ex.Message
            Return False
        End Try
    End Function

#End Region

#Region "Configuration de la base passerelle"

    ''' <summary>
    ''' Replaces the environment's configuration with the one the gateway base holds for its own
    ''' environment (Id_Env_Distant). The connection keys of the local source stay as they are.
    ''' </summary>
    Public Function Importer_Config_Passerelle(ByVal p_BaseERP As claAppBaseCube) As Boolean
        ' Unlike the file functions, this one shows its own messages through f_AffMsg, because it
        ' has no dialog wrapper.
        _ErrorMsg = ""
        Try
            If p_BaseERP Is Nothing OrElse p_BaseERP.DataERP Is Nothing OrElse p_BaseERP.DataERP.Registre Is Nothing Then
                _ErrorMsg = g_Local.GetText(Asy.IdRes, "", "La base passerelle n'est pas connectée.")
                f_AffMsg(_ErrorMsg, MsgBoxStyle.Critical)
                Return False
            End If

            ' Building a cube through the all-cubes selection makes f_Cube try the available cube
            ' types in turn.
            Dim l_Cube As claAppCubeAbstract = f_Cube(CType(TousLesCubes, eTypeCube))
            If l_Cube Is Nothing Then
                ' f_Cube has already set _ErrorMsg when it returns Nothing.
                f_AffMsg(_ErrorMsg, MsgBoxStyle.Critical)
                Return False
            End If

            Dim l_Env As String = CStr(_oBag.UserInfo.Id_Env)
            ' The gateway's keys sit under its own environment number, so reading them and
            ' removing their prefix both use this value.
            Dim l_EnvDistant As String = CStr(p_BaseERP.Id_Env_Distant)
            ' Keeps every key except the connection keys. The whole relative key is lowercased and
            ' must equal a listed name: "Login" is left out, "env_3_login" is kept. The generic
            ' measures are kept too, unlike the file import with 999.
            Dim l_Selection As Func(Of String, Boolean) =
                Function(p_Relative As String) Array.IndexOf(c_Cles_Connexion, p_Relative.ToLowerInvariant()) < 0

            Dim l_dsDistant As New dsRegistre0
            ' Only the gateway registry rows under "\<distant>\" are loaded.
            p_BaseERP.DataERP.Registre.Fill_Liste_Registre(l_dsDistant, "\" & l_EnvDistant & "\")

            Dim l_Nouvelles As New Dictionary(Of String, String)
            For Each l_row As dsRegistre0.crms_registreRow In l_dsDistant.crms_registre.Rows
                Dim l_Relative As String = f_Cle_Relative(l_row.cle, l_EnvDistant)
                If l_Relative Is Nothing OrElse Not l_Selection(l_Relative) Then Continue For
                ' env_<distant>_... becomes env_<local>_...
                l_Relative = f_Cle_Depuis_Fichier(f_Cle_Vers_Fichier(l_Relative, l_EnvDistant), l_Env)
                l_Nouvelles(l_Relative) = f_Valeur(l_row)
            Next

            ' The same predicate drives the deletions, so the local connection keys are neither
            ' deleted nor overwritten.
            f_Remplacer_Selection(l_Cube, l_Env, l_Selection, l_Nouvelles)
            Return True
        Catch ex As Exception
            _ErrorMsg = g_Local.GetText(Asy.IdRes, "", "Echec de l'import de la configuration passerelle.") & vbCr & ex.Message
            f_AffMsg(_ErrorMsg, MsgBoxStyle.Critical)
            Return False
        End Try
    End Function

#End Region

#Region "Codes consolidés"

    ''' <summary>Asks for a file name, then writes every consolidation code of the consolidable tables into it.</summary>
    Public Sub Exporter_Codes_consolides_XML()
        Dim l_Fichier As String
        Using dlg As New SaveFileDialog
            dlg.Filter = "XML (*.xml)|*.xml"
            dlg.FileName = "codes_consolides.xml"
            If dlg.ShowDialog() <> DialogResult.OK Then Exit Sub
            l_Fichier = dlg.FileName
        End Using

        ' Export and import of consolidation codes do not depend on any cube type or registry
        ' selection.
        Cursor.Current = Cursors.WaitCursor
        Dim l_Ok As Boolean = Exporter_Codes_consolides_XML(l_Fichier)
        Cursor.Current = Cursors.Default

        If l_Ok Then
            f_AffMsg(g_Local.GetText(Asy.IdRes, "_#1012", "Export XML terminé.") & vbCr & vbCr & l_Fichier, MsgBoxStyle.Information)
        Else
            f_AffMsg(_ErrorMsg, MsgBoxStyle.Critical)
        End If
    End Sub

    ''' <summary>
    ''' Writes the consolidation codes of every table whose schema entry is Consolidable into a
    ''' single file, without any dialog.
    ''' </summary>
    Public Function Exporter_Codes_consolides_XML(ByVal p_Fichier As String) As Boolean
        _ErrorMsg = ""
        Try
            Dim l_App_Conso As New claAppCubeConso(_oBag)
            Dim l_dsTout As New dsConsolidation0
            ' Each consolidable table is loaded into its own dataset, then merged into l_dsTout,
            ' which is written once at the end.
            For Each l_Table As claSchemaTable In g_AppLayer.Schema.Tables.Values
                If Not l_Table.Consolidable Then Continue For
                Dim l_ds As New dsConsolidation0
                ' The schema's numeric table id is cast to the eSchemaTable value expected by the
                ' consolidation layer.
                l_App_Conso.Fill_Liste_Conso_parTable(l_ds, CType(l_Table.Id_Table, eSchemaTable))
                l_dsTout.Merge(l_ds)
            Next
            l_dsTout.WriteXml(p_Fichier)
            Return True
        Catch ex As Exception
            _ErrorMsg = g_Local.GetText(Asy.IdRes, "", "Echec de l'export XML des codes consolidés.") & vbCr & ex.Message
            Return False
        End Try
    End Function

    ''' <summary>Asks for a file, then replaces every consolidation code with those of the file.</summary>
    Public Sub Importer_Codes_consolides_XML()
        Dim l_Fichier As String
        Using dlg As New OpenFileDialog
            dlg.Filter = "XML (*.xml)|*.xml"
            If dlg.ShowDialog() <> DialogResult.OK Then Exit Sub
            l_Fichier = dlg.FileName
        End Using

        If MsgBox(g_Local.GetText(Asy.IdRes, "", "Les codes consolidés actuels seront remplacés par ceux du fichier.") & vbCrLf &
                  g_Local.GetText(Asy.IdRes, "_#0878", "Confirmez-vous le lancement de ce traitement ?"),
                  CType(MsgBoxStyle.OkCancel + MsgBoxStyle.Question, MsgBoxStyle)) = MsgBoxResult.Cancel Then Exit Sub

        Cursor.Current = Cursors.WaitCursor
        Dim l_App_Conso As New claAppCubeConso(_oBag)
        ' claAppCubeConso reads the file and replaces the codes itself. This method only adds the
        ' confirmation, the cursor and the messages.
        Dim l_Ok As Boolean = l_App_Conso.ImportXML_Donnees_Table_Conso(l_Fichier)
        Cursor.Current = Cursors.Default

        If l_Ok Then
            f_AffMsg(g_Local.GetText(Asy.IdRes, "", "Import XML des codes consolidés terminé."), MsgBoxStyle.Information)
        Else
            ' The failure message comes from the consolidation object, since this method builds
            ' none of its own.
            _ErrorMsg = l_App_Conso.ErrorMsg
            f_AffMsg(_ErrorMsg, MsgBoxStyle.Critical)
        End If
    End Sub

#End Region

#Region "Sélection des clés"

    ''' <summary>
    ''' Both 999 (TousLesCubes) and eTypeCube.Global mean the whole environment except the generic
    ''' measures.
    ''' </summary>
    Private Shared Function f_Est_Tous(ByVal p_TypeCube As eTypeCube) As Boolean
        Return CInt(p_TypeCube) = TousLesCubes OrElse p_TypeCube = eTypeCube.Global
    End Function

    ''' <summary>
    ''' Gives the part of the suggested export file name that names the selection.
    ''' </summary>
    Private Shared Function f_Nom_Selection(ByVal p_TypeCube As eTypeCube) As String
        If f_Est_Tous(p_TypeCube) Then Return "tous"
        If CInt(p_TypeCube) = 0 Then Return "mesures"
        Return p_TypeCube.ToString()
    End Function

    ''' <summary>Generic (shared) roots, relative to the environment.</summary>
    Private Shared Function f_Racines_Generiques(ByVal p_Env As String) As String()
        ' Built from the environment number: environment 3 gives env_3_mesure_gen_spe,
        ' env_3_mesure_calc_gen_spe and env_3_groupe_gen_spe.
        Dim l_Prefixe As String = "env_" & p_Env & "_"
        Return {l_Prefixe & "mesure_gen_spe", l_Prefixe & "mesure_calc_gen_spe", l_Prefixe & "groupe_gen_spe"}
    End Function

    ''' <summary>Tells whether a key (relative to the environment) belongs to the selection.</summary>
    Friend Shared Function f_Selection(ByVal p_TypeCube As eTypeCube, ByVal p_Abreviation As String, ByVal p_Env As String) As Func(Of String, Boolean)
        ' A key is generic when it starts with one of these roots, ignoring case, so
        ' env_3_mesure_gen_spe1nom counts.
        Dim l_Generiques As String() = f_Racines_Generiques(p_Env)
        Dim l_EstGenerique As Func(Of String, Boolean) =
            Function(k As String) l_Generiques.Any(Function(r) k.StartsWith(r, StringComparison.OrdinalIgnoreCase))

        ' Type 0 selects only the generic keys, and 999 or Global selects everything else, so
        ' together they split the environment with no overlap.
        If CInt(p_TypeCube) = 0 Then Return l_EstGenerique
        If f_Est_Tous(p_TypeCube) Then Return Function(k As String) Not l_EstGenerique(k)

        Dim l_Prefixe As String = "env_" & p_Env & "_"
        ' With abbreviation "dev" and environment 3, the roots are env_3_axe_conf_dev,
        ' env_3_mesure_conf_dev and so on. Matching is by prefix, so env_3_mesure_conf_dev2 also
        ' belongs to the cube.
        Dim l_Suffixe As String = "_" & p_Abreviation
        Dim l_Racines As New List(Of String)
        For Each l_Racine As String In {"axe_conf", "mesure_conf", "mesure_erp", "mesure_typ_spe", "mesure_ext_spe", "mesure_calc", "groupe_typ_spe"}
            l_Racines.Add(l_Prefixe & l_Racine & l_Suffixe)
        Next
        Dim l_NomType As String = p_TypeCube.ToString()
        ' A key is selected when it is not generic and starts either with the type name or with
        ' one of the roots. The Length check matters: with an empty abbreviation the roots would
        ' end in "_" and match every cube's keys.
        Return Function(k As String) _
            (Not l_EstGenerique(k)) AndAlso
            (k.StartsWith(l_NomType, StringComparison.OrdinalIgnoreCase) OrElse
             (p_Abreviation.Length > 0 AndAlso l_Racines.Any(Function(r) k.StartsWith(r, StringComparison.OrdinalIgnoreCase))))
    End Function

    ''' <summary>
    ''' Reads the abbreviation only for a single cube type. For 0, 999 and Global it stays empty,
    ''' since those selections never use it. A Nothing abbreviation becomes "".
    ''' </summary>
    Private Function f_Selection(ByVal p_TypeCube As eTypeCube, ByVal p_Cube As claAppCubeAbstract, ByVal p_Env As String) As Func(Of String, Boolean)
        Dim l_Abreviation As String = ""
        If CInt(p_TypeCube) <> 0 AndAlso Not f_Est_Tous(p_TypeCube) Then
            l_Abreviation = If(p_Cube.Info.Abreviation, "")
        End If
        Return f_Selection(p_TypeCube, l_Abreviation, p_Env)
    End Function

    ''' <summary>"\3\env_3_mesure_gen_spe1nom" gives "env_3_mesure_gen_spe1nom"; a key of another environment gives Nothing.</summary>
    Friend Shared Function f_Cle_Relative(ByVal p_Cle As String, ByVal p_Env As String) As String
        ' Compares the "\<env>\" prefix without case. A Nothing key or a key of another
        ' environment gives Nothing, and every caller skips those.
        Dim l_Prefixe As String = "\" & p_Env & "\"
        If p_Cle Is Nothing OrElse Not p_Cle.StartsWith(l_Prefixe, StringComparison.OrdinalIgnoreCase) Then Return Nothing
        Return p_Cle.Substring(l_Prefixe.Length)
    End Function

    ''' <summary>"env_3_mesure_gen_spe1nom" gives "env_{env}_mesure_gen_spe1nom".</summary>
    Friend Shared Function f_Cle_Vers_Fichier(ByVal p_Relative As String, ByVal p_Env As String) As String
        ' Only a leading env_<env>_ is tokenised. Keys named after a cube type are written
        ' unchanged.
        Dim l_Prefixe As String = "env_" & p_Env & "_"
        If p_Relative.StartsWith(l_Prefixe, StringComparison.OrdinalIgnoreCase) Then
            Return "env_" & c_Jeton_Env & "_" & p_Relative.Substring(l_Prefixe.Length)
        End If
        Return p_Relative
    End Function

    Friend Shared Function f_Cle_Depuis_Fichier(ByVal p_Cle As String, ByVal p_Env As String) As String
        ' String.Replace changes every occurrence of {env}, with case. With environment 7,
        ' env_{env}_x gives env_7_x, and keys without the token are returned unchanged.
        Return p_Cle.Replace(c_Jeton_Env, p_Env)
    End Function

#End Region

#Region "Registre"

    ''' <summary>A cube of the environment, to reach its registry (the given type first, else any available one).</summary>
    Private Function f_Cube(ByVal p_TypeCube As eTypeCube) As claAppCubeAbstract
        ' A single cube type is tried alone. Otherwise the available cubes come first, then each
        ' value from cubeDevis through cubeAffretement not yet listed.
        Dim l_Types As New List(Of eTypeCube)
        If CInt(p_TypeCube) <> 0 AndAlso Not f_Est_Tous(p_TypeCube) Then
            l_Types.Add(p_TypeCube)
        Else
            If claAppCubeProvider.Liste_Cube_Dispo IsNot Nothing Then l_Types.AddRange(claAppCubeProvider.Liste_Cube_Dispo)
            For l_Type As Integer = eTypeCube.cubeDevis To eTypeCube.cubeAffretement
                If Not l_Types.Contains(CType(l_Type, eTypeCube)) Then l_Types.Add(CType(l_Type, eTypeCube))
            Next
        End If

        For Each l_Type As eTypeCube In l_Types
            Dim l_Cube As claAppCubeAbstract = Nothing
            ' A failure to build one type is swallowed so that the next type is tried. The first
            ' cube built is returned.
            Try
                l_Cube = claAppCubeProvider.NewCube_Lite(_oBag, l_Type)
            Catch ex As Exception
                l_Cube = Nothing
            End Try
            If l_Cube IsNot Nothing Then Return l_Cube
        Next

        ' Set only when no type gives a cube. Callers then return False without setting another
        ' message.
        _ErrorMsg = g_Local.GetText(Asy.IdRes, "", "Aucun cube n'est disponible pour lire la configuration.")
        Return Nothing
    End Function

    Private Shared Function f_Lire_Registre_Env(ByVal p_Cube As claAppCubeAbstract, ByVal p_Env As String) As dsRegistre0
        Dim l_ds As New dsRegistre0
        ' Only keys under "\<env>\" are asked for. Callers still check each key with
        ' f_Cle_Relative.
        p_Cube.Registre_Fill_Liste_Env(l_ds, "\" & p_Env & "\")
        Return l_ds
    End Function

    ''' <summary>Writes the new keys and deletes the selected keys the new set does not hold.</summary>
    Private Shared Sub f_Remplacer_Selection(ByVal p_Cube As claAppCubeAbstract, ByVal p_Env As String,
                                             ByVal p_Selection As Func(Of String, Boolean),
                                             ByVal p_Nouvelles As Dictionary(Of String, String))
        ' The comparison ignores case, so a registry key that differs from a new key only in case
        ' is not deleted before being rewritten.
        Dim l_Nouvelles As New HashSet(Of String)(p_Nouvelles.Keys, StringComparer.OrdinalIgnoreCase)
        ' Keys outside the selection are never touched. If the new set holds only
        ' env_3_axe_conf_dev1 while the registry holds dev1 and dev2, then dev2 is deleted and
        ' dev1 is rewritten.
        For Each l_row As dsRegistre0.crms_registreRow In f_Lire_Registre_Env(p_Cube, p_Env).crms_registre.Rows
            Dim l_Relative As String = f_Cle_Relative(l_row.cle, p_Env)
            If l_Relative Is Nothing OrElse Not p_Selection(l_Relative) Then Continue For
            If Not l_Nouvelles.Contains(l_Relative) Then p_Cube.Registre_DeleteKey_Env(l_row.cle)
        Next
        For Each l_Cle As KeyValuePair(Of String, String) In p_Nouvelles
            ' Relative keys get their "\<env>\" prefix back, so writes go under the local
            ' environment.
            p_Cube.Registre_WriteKey_Env("\" & p_Env & "\" & l_Cle.Key, l_Cle.Value, False)
        Next
    End Sub

    ''' <summary>
    ''' A missing value is exported and imported as "", so the value field is never DBNull.
    ''' </summary>
    Private Shared Function f_Valeur(ByVal p_Row As dsRegistre0.crms_registreRow) As String
        If IsDBNull(p_Row("valeur")) Then Return ""
        Return CStr(p_Row("valeur"))
    End Function

    ''' <summary>
    ''' An empty message is ignored, and every other message is traced. In batch mode it goes to the
    ''' journal instead of a MsgBox, so no dialog stops the run.
    ''' </summary>
    Private Sub f_AffMsg(ByVal p_Msg As String, ByVal p_Style As MsgBoxStyle)
        If String.IsNullOrEmpty(p_Msg) Then Exit Sub
        _oBag.AddTrace(p_Msg)
        If _oBag.GlobalInfo.ModeBatch Then
            _oBag.Batch.Journal.AjouterInfo(p_Msg)
        Else
            MsgBox(p_Msg, p_Style)
        End If
    End Sub

#End Region

End Class
