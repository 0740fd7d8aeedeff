Imports System.Data.SqlClient
Imports ReflexClient.Common
Imports ReflexClient.Utility

Imports ReflexClient.DataLayer
Imports ReflexClient.DataLayer.claDataAccess


Partial Public MustInherit Class claAppCubeAbstract : Inherits claAppRoot

#Region "Notes"
    '15/02/2018 : ajout d'une déclaration de result_count (l'objectif est d'avoir de façon indirecte un accès au paramètre de retour des procs stockées)
#End Region


#Region "Propriétés"

#Region "Attributes"

    ''' <summary>
    ''' Data access to the cube table, created by Initialiser_Cube on the full path only. The count,
    ''' date, delete and save methods below all go through it.
    ''' </summary>
    Protected _oDataCube As claDataCube

    ''' <summary>
    ''' Once a failed bulk copy in Enregistrer_Dataset sets it, every later call on this instance
    ''' goes straight to the classic method.
    ''' </summary>
    Protected _flag_Methode_Ecriture_Classique As Boolean

    ''' <summary>
    ''' Row count from the last Delete_Table, or -1 when it failed.
    ''' </summary>
    Protected _Result_Count As Integer

    ''' <summary>
    ''' Cleared at each Enregistrer_Dataset and set when an interactive bulk copy fails; read
    ''' through MessageProgression.
    ''' </summary>
    Private _StatusMsg As String

    Private _InfoMsg As String

#End Region

#End Region


#Region "Configuration du cube (renseignée par chaque cube avant Initialiser_Cube)"

    ''' <summary>
    ''' Set by each concrete cube before it calls Initialiser_Cube; the public Config_* properties
    ''' only read these values back.
    ''' </summary>
    Protected _TypeCube As eTypeCube
    Protected _TypeCubeParent As eTypeCube
    Protected _IdTableCube As eSchemaTable
    Protected _PrimaryKeyTableCube As String = ""
    Protected _Cle_Registre_RestrictionCodesERP As String = ""
    Protected _Config_DepuisTablesCRM As Boolean
    Protected _Config_frmListe_Options As Boolean
    Protected _Config_FiltreCommerciaux As Boolean
    Protected _Config_FiltreAcheteurs As Boolean
    Protected _Config_FiltreCommandes As Boolean
    Protected _Config_FiltreDevis As Boolean
    Protected _Config_FiltreOpport As Boolean
    Protected _Config_FiltrePrixRevient As Boolean
    Protected _Config_FiltreAffretement As Boolean
    Protected _AbreviationTableCube As String = ""
    ''' <summary>Suffixe des mesures ERP de ce cube dans le registre (vide : pas de mesures ERP, pas de table jumelle).</summary>
    Protected _SuffixeMesureERP_DansRegistre As String = ""
    Protected _IsReady As Boolean

    ''' <summary>Le cube est ouvert par la synchronisation.</summary>
    Protected _DepuisSynchro As Boolean
    ''' <summary>Le cube est ouvert depuis la fiche d'une société.</summary>
    Protected _DepuisFicheSociete As Boolean
    ''' <summary>Cube allégé.</summary>
    Protected _Lite As Boolean

#End Region

#Region "Constructeur"

    ''' <summary>
    ''' Stores the environment id used as the registry key prefix, plus the opening context. The
    ''' schema is not built here: the derived cube calls Initialiser_Cube once its configuration is
    ''' set.
    ''' </summary>
    Protected Sub New(ByVal p_oBag As ReflexClient.Common.claBag, ByVal p_Id_env As Integer,
                      ByVal p_DepuisSynchro As Boolean, ByVal p_DepuisFicheSociete As Boolean, ByVal p_Lite As Boolean)
        MyBase.New(p_oBag)
        _Id_env = p_Id_env
        _DepuisSynchro = p_DepuisSynchro
        _DepuisFicheSociete = p_DepuisFicheSociete
        _Lite = p_Lite
        _dicCategoriesDate = New dicCubeCategorieDate(p_oBag)
    End Sub

    ''' <summary>
    ''' Créer le schéma du cube et les accès aux données de sa table, une fois la configuration du cube renseignée
    ''' (type, table, abréviation). Le cube allégé (licences) n'a que sa ligne d'information ; le cube complet lit
    ''' ses groupes et champs dans le registre de la base client, ses paramètres, puis complète ses catégories.
    ''' </summary>
    Protected Sub Initialiser_Cube()
        ' A fresh schema is created on each call, so calling again discards what was loaded
        ' before.
        _dsCubeSchema = New dsCubeSchema
        _CodeCube = _Abreviation
        If _Lite Then
            Charge_RegistreCube()
        Else
            ' The order matters. The parameters are read after the schema is loaded and before the
            ' categories are completed. The data objects are built last so they receive the
            ' completed schema.
            Charge_dsCubeSchema()
            MiseAJour_Actualiser_Parametres_Configuration()
            Completer_Table_Categories()
            _oDataCube = New claDataCube(CByte(_Id_env), oDataBase, _dsCubeSchema, _NomTableCube)
            _oDataExtractor = New claDataCubeExtractor(CByte(_Id_env), oDataBase, _dsCubeSchema, _NomTableCube)
            _oAppExternal = New claAppCubeExternal(_oBag, _Id_env, Me)
        End If
        ' Set on both paths, so IsReady does not show whether the data objects were created.
        _IsReady = True
    End Sub

#End Region

#Region "Propriétés publiques"

    Public ReadOnly Property IsReady As Boolean
        Get
            Return _IsReady
        End Get
    End Property

    Public ReadOnly Property Info As dsCubeSchema.dtCubeInfoRow
        Get
            Return _rowCubeInfo
        End Get
    End Property

    Public ReadOnly Property dsCubeSchema As dsCubeSchema
        Get
            Return _dsCubeSchema
        End Get
    End Property

    Public ReadOnly Property TypeCube As eTypeCube
        Get
            Return _TypeCube
        End Get
    End Property

    Public ReadOnly Property CodeCube As String
        Get
            Return _CodeCube
        End Get
    End Property

    Public ReadOnly Property NomTableCube As String
        Get
            Return _NomTableCube
        End Get
    End Property

    Public ReadOnly Property NomTableRestriction As String
        Get
            Return _NomTableRestriction
        End Get
    End Property

    Public ReadOnly Property SuffixeMesureERP_DansRegistre As String
        Get
            Return _SuffixeMesureERP_DansRegistre
        End Get
    End Property

    ''' <summary>
    ''' True whenever the ERP measure suffix is not blank.
    ''' </summary>
    Public ReadOnly Property ExisteTableJumelle As Boolean
        Get
            Return Not String.IsNullOrWhiteSpace(_SuffixeMesureERP_DansRegistre)
        End Get
    End Property

    ''' <summary>
    ''' Reads the extractor, which this class creates only on the full path of Initialiser_Cube.
    ''' </summary>
    Public ReadOnly Property LastExtractorRequest As String
        Get
            Return _oDataExtractor.LastRequest
        End Get
    End Property

    Public ReadOnly Property LastDataRequest As String
        Get
            Return _oDataCube.LastRequest
        End Get
    End Property

    ''' <summary>Date de la dernière consolidation du cube (notée par l'écran de consolidation).</summary>
    Public ReadOnly Property Date_Derniere_Conso As String
        Get
            ' The key is relative, so it is read under the current environment; the result is
            ' empty when the key has not been written.
            Return Registre_ReadKey_Env(_CodeCube & "DateMajConso", "", False)
        End Get
    End Property

    ''' <summary>Le cube est ouvert pour une consolidation : les catégories non consolidables ne sont pas proposées.</summary>
    Public Sub Initialiser_Contexte_Consolidation()
        _Contexte_Consolidation = True
    End Sub

    Public ReadOnly Property Cle_Registre_RestrictionCodesERP As String
        Get
            Return _Cle_Registre_RestrictionCodesERP
        End Get
    End Property

    ' Configuration du cube lue par les écrans (filtres proposés, options de la liste)
    Public ReadOnly Property Config_DepuisTablesCRM As Boolean
        Get
            Return _Config_DepuisTablesCRM
        End Get
    End Property
    Public ReadOnly Property Config_frmListe_Options As Boolean
        Get
            Return _Config_frmListe_Options
        End Get
    End Property
    Public ReadOnly Property Config_FiltreCommerciaux As Boolean
        Get
            Return _Config_FiltreCommerciaux
        End Get
    End Property
    Public ReadOnly Property Config_FiltreAcheteurs As Boolean
        Get
            Return _Config_FiltreAcheteurs
        End Get
    End Property
    Public ReadOnly Property Config_FiltreCommandes As Boolean
        Get
            Return _Config_FiltreCommandes
        End Get
    End Property
    Public ReadOnly Property Config_FiltreDevis As Boolean
        Get
            Return _Config_FiltreDevis
        End Get
    End Property
    Public ReadOnly Property Config_FiltreOpport As Boolean
        Get
            Return _Config_FiltreOpport
        End Get
    End Property
    Public ReadOnly Property Config_FiltrePrixRevient As Boolean
        Get
            Return _Config_FiltrePrixRevient
        End Get
    End Property
    Public ReadOnly Property Config_FiltreAffretement As Boolean
        Get
            Return _Config_FiltreAffretement
        End Get
    End Property
    Public ReadOnly Property Config_MesuresERP As Boolean
        Get
            Return _Config_MesuresERP
        End Get
    End Property

    ''' <summary>Colonnes confidentielles retirées du cube (utilisateur sans droit).</summary>
    Public Property ListeMesuresConfidentielles As List(Of String)
        Get
            Return _ListeMesuresConfidentielles
        End Get
        Set(value As List(Of String))
            _ListeMesuresConfidentielles = value
        End Set
    End Property

    ''' <summary>Messages notés pendant la session (repli d'enregistrement, erreurs).</summary>
    Public ReadOnly Property MessageJournal_session As String
        Get
            Return _MessageJournal_session
        End Get
    End Property

    ''' <summary>Dernière actualisation des codes consolidés (lue par Detecter_Modification_Codes_Consolides).</summary>
    Public ReadOnly Property Date_Derniere_Maj_Codes_Consolides As DateTime
        Get
            Return _Date_Derniere_Maj_Codes_Consolides
        End Get
    End Property

    ''' <summary>Dossier d'export XML des données du cube, et configuration d'environnement exportée / importée.</summary>
    Public Property RepertoireXML As String
        Get
            Return _RepertoireXML
        End Get
        Set(value As String)
            _RepertoireXML = value
        End Set
    End Property

    Public Property ds_Export_Config As DataSet
        Get
            Return _ds_Export_Config
        End Get
        Set(value As DataSet)
            _ds_Export_Config = value
        End Set
    End Property

    Public Function Count_NbEnr_Table(ByVal p_nom_table As String) As Integer
        ' Returns 0 when the count fails, so a failure looks the same as an empty table.
        Return If(_oDataCube.Count_NbEnr_Table(p_nom_table), _oDataCube.Result_Count, 0)
    End Function

    Public Function Get_Min_Date_Table(ByVal p_nom_table As String) As Date
        ' Returns Date.MinValue when the query fails; Get_Max_Date_Table below does the same.
        Return If(_oDataCube.Get_Min_Date_Table(p_nom_table), _oDataCube.Result_Date, Date.MinValue)
    End Function

    Public Function Get_Max_Date_Table(ByVal p_nom_table As String) As Date
        Return If(_oDataCube.Get_Max_Date_Table(p_nom_table), _oDataCube.Result_Date, Date.MinValue)
    End Function

    ''' <summary>Libérer la table temporaire des données externes et fermer le journal du magasin.</summary>
    Public Sub Detruire_Cube()
        ' Each object is released only if it was created, so a lite cube can call this too.
        If _oDataExtractor IsNot Nothing Then _oDataExtractor.Detruire_Table_Temporaire()
        If _oAppExternal IsNot Nothing Then _oAppExternal.Fermer_Magasin()
    End Sub

    ''' <summary>Le magasin des mesures externes du cube (fichiers source importés dans ses modèles).</summary>
    Public ReadOnly Property External As claAppCubeExternal
        Get
            Return _oAppExternal
        End Get
    End Property

    ''' <summary>Dossier par défaut des fichiers source des mesures externes.</summary>
    Public ReadOnly Property RepertoireMesuresExternes As String
        Get
            ' Gives <user app data>\Cubes\MesuresExternes.
            Return System.IO.Path.Combine(RepertoireSauvegardeCube, "MesuresExternes")
        End Get
    End Property

    ''' <summary>Message du dernier enregistrement de données (bascule vers la méthode classique), pour la fenêtre de progression.</summary>
    Public ReadOnly Property MessageProgression As String
        Get
            Return _StatusMsg
        End Get
    End Property

    ''' <summary>Dossier des modèles de cube de l'utilisateur, et celui de ce cube.</summary>
    Public ReadOnly Property RepertoireSauvegardeCube As String
        Get
            Return System.IO.Path.Combine(CalreVo.Kernel.claXmlIniManager.Get_UserAppData_Path, "Cubes")
        End Get
    End Property

    Public ReadOnly Property RepertoireSauvegardeCube_TypeCube As String
        Get
            ' One subfolder per cube abbreviation under the Cubes folder.
            Return System.IO.Path.Combine(RepertoireSauvegardeCube, _Abreviation)
        End Get
    End Property

#End Region

#Region "Paramètres de configuration (lus par chaque cube)"

    ''' <summary>Relire dans le registre les paramètres dont dépendent les colonnes du cube.</summary>
    Public Overridable Sub MiseAJour_Actualiser_Parametres_Configuration()
    End Sub

    ''' <summary>Activer, renommer ou désactiver les colonnes du schéma selon les paramètres.</summary>
    Public Overridable Sub Completer_Table_Categories()
    End Sub

    ''' <summary>Supprimer une ligne de la table du cube.</summary>
    Public Overridable Function Delete_Record_TableCube(ByVal p_datarow As DataRow, Optional ByVal p_Delete_Aussi_Table_Jumelle As Boolean = False) As Boolean
        ' The base cube supports no single-row delete and always reports failure; a derived cube
        ' has to override this.
        Return False
    End Function


#End Region

#Region "Compte le nombre d'enregistrement renseigné dans une table pour une colonne de type alpha"
    'on ramène le nombre d'éléments dont le contenu est non vide
    Public Function Count_NbEnrRenseigne_Colonne_Alpha(p_nom_table As String, p_nom_colonne As String) As Integer

        ' Also 0 when the data cube's count fails, not only when no value is filled in.
        Count_NbEnrRenseigne_Colonne_Alpha = 0

        If _oDataCube.Count_NbEnrRenseigne_Colonne_Alpha(p_nom_table, p_nom_colonne) Then
            Count_NbEnrRenseigne_Colonne_Alpha = _oDataCube.Result_Count
        End If

    End Function

#End Region

#Region "Compte le nombre d'enregistrement renseigné dans une table pour une colonne de type numérique"
    'on ramène le nombre d'éléments dont le contenu différent de zéro
    Public Function Count_NbEnrRenseigne_Colonne_Numerique(p_nom_table As String, p_nom_colonne As String) As Integer

        Count_NbEnrRenseigne_Colonne_Numerique = 0

        If _oDataCube.Count_NbEnrRenseigne_Colonne_Numerique(p_nom_table, p_nom_colonne) Then
            Count_NbEnrRenseigne_Colonne_Numerique = _oDataCube.Result_Count
        End If

    End Function

#End Region

#Region "Delete_Table"

    ''' <summary>
    ''' Clears the indicators first, and also deletes the twin table when asked. On failure the
    ''' error combines a localized message with the data cube's error, and _Result_Count becomes -1.
    ''' </summary>
    Public Function Delete_Table(p_nom_table As String, Optional p_Delete_Aussi_Table_Jumelle As Boolean = False) As Boolean
        f_Raz_indicateurs()

        If _oDataCube.Delete_Table(p_nom_table, p_Delete_Aussi_Table_Jumelle) = False Then
            '10/07/2015
            f_Set_ErrorMsg(Loc.GetText(Asy.IdRes, "", "Une erreur est survenue au niveau de la suppression des données de la table {0} dans le cube du groupe de base de données.", New String() {p_nom_table}) & _
                            " " & _
                            _oDataCube.ErrorMsg)
            _Result_Count = -1
            Return False
        End If
        _Result_Count = _oDataCube.Result_Count
        Return True

    End Function

#End Region

#Region "Enregistrer_Dataset"
    ''' <summary>
    ''' Saves the first table of ds_source into the cube table by bulk copy, unless an earlier
    ''' failure has already switched this instance to the classic method.
    ''' </summary>
    Public Function Enregistrer_Dataset(ds_source As DataSet, p_nom_table As String, Optional p_TableJumelleACreer As Boolean = False, Optional p_Infos_dataset As String = "") As Boolean

        f_Raz_indicateurs()
        _StatusMsg = String.Empty
        _InfoMsg = String.Empty

        If _flag_Methode_Ecriture_Classique = True Then
            Return Enregistrer_Dataset_Classique(ds_source:=ds_source, p_nom_table:=p_nom_table, p_TableJumelleACreer:=p_TableJumelleACreer)
        End If

        Dim retour As Boolean = False

        Dim compteur As Integer = 0
        ' In batch mode bulk copy is tried up to 5 times, with a 10000 ms pause after each failed
        ' attempt before the next.
        Dim Max_Iteration As Integer = 5
        Dim delai_temporisation As Integer = 10000

        If _oBag.GlobalInfo.ModeBatch = True Then
            Do Until (retour = True OrElse compteur >= Max_Iteration)
                compteur += 1
                retour = Enregistrer_Dataset_Bulkcopy(ds_source:=ds_source, p_nom_table:=p_nom_table, p_TableJumelleACreer:=p_TableJumelleACreer)
                If retour Then
                    If compteur > 1 Then
                        f_Set_ErrorMsg(String.Format("Une erreur est survenue lors de la {0}ème tentative d'enregistrement des données dans le cube via la méthode bulkcopy.", compteur))
                    End If
                Else
                    _oBag.Batch.Journal.AjouterInfo(String.Format("Succès d'enregistrement des données de la table {0} dans le cube en utilisant la méthode bulkcopy. Nb tentatives : {1}/{2}", p_nom_table, compteur, Max_Iteration) & p_Infos_dataset)
                    f_Set_ErrorMsg(_ErrorMsg)

                    ' After the fifth failure the instance switches to the classic method for the
                    ' rest of its life and tries it once; the loop then ends.
                    If compteur >= Max_Iteration Then
                        _flag_Methode_Ecriture_Classique = True
                        _oBag.Batch.Journal.AjouterInfo("Echec au niveau de l'enregistrement des données dans le cube selon la méthode bulkload. La méthode classique va être utilisée jusqu'à la fin du traitement.")

                        retour = Enregistrer_Dataset_Classique(ds_source:=ds_source, p_nom_table:=p_nom_table, p_TableJumelleACreer:=p_TableJumelleACreer)
                        If retour Then
                            _oBag.Batch.Journal.AjouterInfo("Echec au niveau de la méthode classique utilisée en mode batch")
                        End If
                    Else
                        System.Threading.Thread.Sleep(delai_temporisation)
                    End If
                End If
            Loop
        Else
            ' Interactive mode makes a single bulk attempt. On failure it switches to the classic
            ' method for the session, records the status and session messages, and returns the
            ' classic result.
            retour = Enregistrer_Dataset_Bulkcopy(ds_source:=ds_source, p_nom_table:=p_nom_table, p_TableJumelleACreer:=p_TableJumelleACreer)
            If retour Then
            Else
                'on bascule sur le fonctionnement classique jusqu'à la fin de la session
                _flag_Methode_Ecriture_Classique = True

                _StatusMsg = Loc.GetText(Asy.IdRes, "", "Echec au niveau de la méthode bulkcopy. Utilisation de la méthode classique.", New String() {})
                f_Add_MessageJournal_Session(String.Format("Echec au niveau de l'enregistrement des données de la table {0} dans le cube selon la méthode bulkload. La méthode classique va être utilisée jusqu'à la fin du traitement.", p_nom_table) & p_Infos_dataset)
                f_Add_MessageJournal_Session(_ErrorMsg)

                retour = Enregistrer_Dataset_Classique(ds_source:=ds_source, p_nom_table:=p_nom_table, p_TableJumelleACreer:=p_TableJumelleACreer)
            End If
        End If
        Return retour
    End Function
    ''' <summary>
    ''' Writes the rows inside one transaction, and any failing step rolls back and returns False.
    ''' An empty dataset or an empty first table returns True without opening a transaction.
    ''' </summary>
    Public Function Enregistrer_Dataset_Classique(ds_source As DataSet, p_nom_table As String, Optional p_TableJumelleACreer As Boolean = False) As Boolean

        f_Raz_indicateurs()

        Dim retour As Boolean = True  'fixé n'importe comment
        If ds_source.Tables.Count = 0 Then
            Return True
        End If
        If ds_source.Tables(0).Rows.Count = 0 Then
            Return True
        End If

        ' Select Case True takes the first branch only when BeginTransaction fails.
        Select Case True
            Case Not oDataBase.BeginTransaction()
                f_Set_ErrorMsg("Echec au niveau du démarrage d'une transaction sql. " _
                               & oDataBase.ErrorMsg)
                Return False
            Case Else

                Dim dtb_source As New DataSet()
                ' Clone copies the structure without rows, and the table is renamed to the
                ' destination so the insert adapter targets it.
                dtb_source = ds_source.Clone()
                dtb_source.Tables(0).TableName = p_nom_table
                _oDataCube.Init_Adapter_Insert_Bloc(dtb_source, p_nom_table)
                ' The source rows are copied into the clone before the adapter sends them.
                If Enregistrer_Dataset_V44_Copier_Dr_Source_Dans_dr_Destination__Old(ds_source, dtb_source) = False Then
                    oDataBase.Rollback()
                    Return False
                End If

                If _oDataCube.Update_Liste_Generique(dtb_source) = False Then

                    ' The rows that were sent are traced together with the error before the
                    ' rollback.
                    f_Tracer_Ligne_Annexe(dtb_source, p_nom_table, _oDataCube.ErrorMsg)
                    oDataBase.Rollback()
                    Return False
                End If

                If p_TableJumelleACreer Then

                    'table jumelle
                    Dim dtb_source_TableJumelle As New DataSet()
                    dtb_source_TableJumelle = ds_source.Clone()
                    dtb_source_TableJumelle.Tables(0).TableName = p_nom_table & cst_suffix_table_mere_for_DataCube_dtb

                    Dim flag_delete As Boolean = False
                    Dim dtcols As New ArrayList

                    ' Removes the columns lying strictly between the primary-key column and the
                    ' first column with the calculated prefix. With columns a, pk, x, y, calc_1,
                    ' z, the twin keeps a, pk, calc_1 and z. The column name is lowercased before
                    ' comparing, so the constants only match in lower case.
                    For Each dtcol_del As DataColumn In dtb_source_TableJumelle.Tables(0).Columns

                        If dtcol_del.ColumnName.ToLower = cst_Nom_Colonne_pk_lng_Num_Enr Then
                            flag_delete = True
                            Continue For
                        End If

                        If flag_delete Then

                            If dtcol_del.ColumnName.ToLower.StartsWith(cst_prefixe_col_Calculee) Then
                                Exit For
                            End If
                            dtcols.Add(dtcol_del.ColumnName)

                        End If
                    Next

                    ' The columns are removed after the scan because changing the collection
                    ' inside the For Each would throw.
                    For Each col_del As String In dtcols
                        dtb_source_TableJumelle.Tables(0).Columns.Remove(col_del)
                    Next

                    _oDataCube.Init_Adapter_Insert_Bloc(dtb_source_TableJumelle,
                                             dtb_source_TableJumelle.Tables(0).TableName)

                    ' A False result here rolls back the main table's insert as well.
                    If Enregistrer_Dataset_Ajouter_ligne_Std_si_Absente(ds_source, dtb_source_TableJumelle) Then

                    Else
                        oDataBase.Rollback()
                        Return False
                    End If

                    If _oDataCube.Update_Liste_Generique(dtb_source_TableJumelle) Then

                    Else
                        f_Tracer_Ligne_Annexe(dtb_source_TableJumelle, dtb_source_TableJumelle.Tables(0).TableName, _oDataCube.ErrorMsg)
                        oDataBase.Rollback()
                        Return False
                    End If
                End If

                ' A failed commit is traced with the database error and makes the method return
                ' False.
                If oDataBase.Commit() = False Then

                    f_Tracer_Ligne_Annexe(ds_source, p_nom_table, oDataBase.ErrorMsg)
                    retour = False
                End If
        End Select

        Return retour
    End Function

#End Region

End Class
