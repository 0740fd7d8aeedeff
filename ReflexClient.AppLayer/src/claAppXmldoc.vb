Imports ReflexClient.Common
Imports ReflexClient.DataLayer

Public Class claAppXmldoc
    Inherits claAppRoot

    Private _Id_base As Integer = oDataBase.Id_Base
    Private _id_domaine_principal As Byte
    Private _id_sous_domaine_principal As Byte
    Private oAppModif As claAppModif
    Private oDataXmldoc As claDataXmldoc
    Private oDataGenerique As claDataGenerique

    Public Sub New(ByVal p_Bag As claBag, ByVal p_id_domaine As eDomaineDoc, ByVal p_id_sous_domaine As Byte)
        MyBase.New(p_Bag)

        _id_domaine_principal = CByte(p_id_domaine)
        _id_sous_domaine_principal = p_id_sous_domaine 'stockage du domaine principal en cas de changement de domaine par l'appli
        oDataXmldoc = New claDataXmldoc(CByte(Me._Id_env), _oBag.UserInfo, oDataBase, p_id_domaine, p_id_sous_domaine)
        oDataXmldoc.Date_Recent = _oBag.UserGlobalSettings.Date_Recent
        oDataXmldoc.Date_Nouveau = _oBag.UserGlobalSettings.Date_Nouveau
        oDataGenerique = New claDataGenerique(Me._Id_env, oDataBase)

        oAppModif = New claAppModif

    End Sub


#Region "Documents"

    ''' <summary>
    ''' Charger la Liste des Elements
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks>filtre fo_archive = false</remarks>
    Public Function Fill_Liste_Documents() As dsListeDoc

        Dim x = New dsListeDoc

        'données pour le treeview
        Ajouter_donnees_treeview(x)

        'récupérer la liste de tous les documents
        Me.oDataXmldoc.Fill_Liste_Xmldoc(x, -999)

        'Mettre en visibilité --> les strikeout
        Me.oDataXmldoc.Update_Date_Visibilite_Liste_Xmldoc(x)

        'Mise à jour des indicateurs 
        f_Ajouter_colonne_icone_ligne(x)

        Return x
    End Function

    ''' <summary>
    ''' Charger la Liste des Elements
    ''' </summary>
    ''' <param name="p_idUser">Id_User pour savoir qui est concerné</param>
    ''' <returns></returns>
    ''' <remarks>filtre fo_archive = false</remarks>
    Public Function Fill_Liste_Documents_By_Id_User(ByVal p_idUser As Integer) As dsListeDoc

        Dim x = New dsListeDoc
        Ajouter_donnees_treeview(x)
        Me.oDataXmldoc.Fill_Liste_Xmldoc(x, p_idUser)

        Me.oDataXmldoc.Update_Date_Visibilite_Liste_Xmldoc(x)
        f_Ajouter_colonne_icone_ligne(x)

        Return x
    End Function

    Private Sub Ajouter_donnees_treeview(ByVal x As dsListeDoc)

        'rajouter le groupe public
        Dim drnew As dsListeDoc.dtGroupeRow = x.dtGroupe.NewdtGroupeRow

        'groupe public
        drnew.id_groupe_liste = 0
        drnew.lib_groupe_liste = Me._oBag.Local.GetText(Asy.IdRes, "frmDocAdd", "Key_Public")
        x.dtGroupe.Rows.Add(drnew)


        'groupe mes documents
        drnew = x.dtGroupe.NewdtGroupeRow
        drnew.id_groupe_liste = 1
        drnew.lib_groupe_liste = Me._oBag.Local.GetText(Asy.IdRes, "Win_Common", "k_Perso")
        x.dtGroupe.Rows.Add(drnew)

        'groupe PARTAGER
        drnew = x.dtGroupe.NewdtGroupeRow
        drnew.id_groupe_liste = 2
        drnew.lib_groupe_liste = Me._oBag.Local.GetText(Asy.IdRes, "frmXmldocComplete", "Key_Partager")
        x.dtGroupe.Rows.Add(drnew)

    End Sub

    Protected Overrides Sub f_Ajouter_colonne_icone_ligne(ByVal ds As System.Data.DataSet)

        Dim VARimgstate As DataColumn

        If ds.Tables(0).Columns.Contains(Consts_col_Xmldoc.G_B_EXIST_DOC) AndAlso
            ds.Tables(0).Columns.Contains(Consts_col_Xmldoc.G_COL_ID_ETAT) AndAlso
            ds.Tables(0).Columns.Contains(Consts_col_Xmldoc.G_COL_STR_ICONE_ETAT) AndAlso
            ds.Tables(0).Columns.Contains(Consts_col_Xmldoc.G_COL_URGENT) AndAlso
            ds.Tables(0).Columns.Contains("Imgetat_selection") Then

            'ajout de la colonne dans le dataset
            VARimgstate = New DataColumn("IMG_ETAT", Type.GetType("System.String"))
            VARimgstate.Expression = "IIF(ETAT_DOC> 0, Imgetat_selection , Imgetat )"

            ds.Tables(0).Columns.Add(VARimgstate)

        End If
    End Sub

#End Region

#Region "Documents User---plugin Fenetre Principale et plugin Doc associés"

    ''' <summary>
    ''' Charger la Liste des Elements
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks>filtre forcé sur le domaine principal défini par id_env_defaut</remarks>
    Public Function Fill_Liste_Documents_User() As dsListeDoc

        Dim x = New dsListeDoc
        'récupérer la liste de tous les documents
        oDataXmldoc.Fill_Liste_Xmldoc_User(x)

        Return x

    End Function
#End Region
#Region "Detail Document"


    Public Sub New_Detail_Document(ByVal ds As dsXmldoc0)

        ds.Clear()

        'creer une nouvelle ligne dans crmd_xmldoc
        Dim oNewRow As ReflexClient.Common.dsXmldoc0.crmd_xmldocRow
        oNewRow = ds.crmd_xmldoc.AddNewRow(CByte(_Id_env))

        oNewRow.id_domaine = _id_domaine_principal
        oNewRow.id_sous_domaine = _id_sous_domaine_principal
        oNewRow.id_user_prop = CShort(_Id_user)

    End Sub

    ''' <summary>
    ''' Fille les 2 Tables relatives a la fiche d'un Document (table en cours et table d'historique)
    ''' </summary>
    ''' <param name="ds"></param>
    ''' <param name="p_id_Xmldoc"></param>
    ''' <returns></returns>
    Public Function Fill_Detail_Document(ByVal ds As ReflexClient.Common.dsXmldoc0, ByVal p_id_Xmldoc As Integer) As Boolean

        ds.Clear()
        If Not Me.oDataXmldoc.Fill_Detail_Xmldoc_et_Liste_part(ds, p_id_Xmldoc) Then
            Me._ErrorMsg = Me.oDataXmldoc.ErrorMsg
            ds.Clear()
            Return False
        End If

        Return True


    End Function

    ''' <summary>
    ''' Fille les 2 Tables relatives a la fiche d'un Document (table en cours et table d'historique)
    ''' </summary>
    ''' <param name="ds"></param>
    ''' <param name="p_list_id_Xmldoc"></param>
    ''' <returns></returns>
    Public Function Fill_Detail_Documents(ByVal ds As ReflexClient.Common.dsXmldoc0, ByVal p_list_id_Xmldoc As List(Of Integer)) As Boolean

        ds.Clear()
        If Not Me.oDataXmldoc.Fill_List_Detail_Xmldoc_et_Liste_part(ds, p_list_id_Xmldoc) Then
            Me._ErrorMsg = Me.oDataXmldoc.ErrorMsg
            ds.Clear()
            Return False
        End If

        Return True


    End Function

    ''' <summary>
    ''' Fille les 2 Tables relatives a la fiche d'un Document (table en cours et table d'historique)
    ''' </summary>
    ''' <param name="ds"></param>
    ''' <param name="p_lib_Xmldoc"></param>
    ''' <returns></returns>
    Public Function Fill_Detail_Document_ByLibelle(ByVal ds As ReflexClient.Common.dsXmldoc0, ByVal p_lib_Xmldoc As String) As Boolean

        ds.Clear()
        Dim retBool As Boolean

        If Me.oDataXmldoc.GetId_ByLibelle(p_lib_Xmldoc, False) Then

            retBool = Me.oDataXmldoc.Fill_Detail_Xmldoc_et_Liste_part(ds, Me.oDataXmldoc.Result_Id)
        Else
            retBool = False
            Return retBool
        End If

        If Not retBool Then
            Me._ErrorMsg = Me.oDataXmldoc.ErrorMsg
            ds.Clear()
            Return False
        End If

        Return True


    End Function

#Region "Ajout, maj , delete livre "
    ''' <summary>
    ''' MAJ des tables crmd_xmldoc, crmd_xmldoc_part
    ''' </summary>
    ''' <param name="ds"></param>
    ''' <returns></returns>
    ''' <remarks>Cette opération force le verrou </remarks>
    Public Function Add_Detail_Document(ByVal ds As dsXmldoc0) As Boolean


        Dim rowEnCours As dsXmldoc0.crmd_xmldocRow = ds.crmd_xmldoc.Rows(0)

        f_Raz_indicateurs()

        f_Set_tracabilite_datarow_ADD(rowEnCours)

        'Raz des dates de visibilité
        rowEnCours.date_visibilite = rowEnCours.date_creation

        'debut de trasaction
        oDataBase.BeginTransaction()

        'Etape 1 : controles avant acceptation
        If Not Me.cf_Controles(rowEnCours) Then
            oDataBase.Rollback()
            Return False
        End If

        rowEnCours.id_xmldoc = CInt(oDataBase.GetNextId(eSchemaTable.crmd_xmldoc))
        If rowEnCours.id_xmldoc = 0 Then
            Me._ErrorMsg = "Pas de chargement du plugin 'Document'"
            oDataBase.Rollback()
            Return False

        End If


        'AJOUT trace cliente
        If Not Me.oAppModif.Trace_Add(eSchemaTable.crmd_xmldoc, rowEnCours.id_xmldoc) Then
            Me._ErrorMsg = Me.oAppModif.ErrorMsg
            oDataBase.Rollback()
            Return False
        End If


        'AJOUT des participations
        If Not Me.cf_Acceptation_subdoc_part(ds, rowEnCours.id_xmldoc) Then
            oDataBase.Rollback()
            Return False
        End If

        If Not Me.cf_Insert_or_Update_Clddoc_doc_part(ds) Then
            oDataBase.Rollback()
            Return False
        End If

        If Not Me.oDataXmldoc.Update_Detail_xmldoc_et_Liste_part(ds) Then
            Me._ErrorMsg = Me.oDataXmldoc.ErrorMsg
            oDataBase.Rollback()
            Return False
        End If

        If Not oDataBase.Commit() Then
            Me._ErrorMsg = oDataBase.ErrorMsg
            Return False
        End If

        Return True

    End Function


    ''' <summary>
    ''' MAJ de la Table Xmldoc
    ''' </summary>
    ''' <param name="ds"></param>
    ''' <returns></returns>
    ''' <remarks>Cette opération force le verrou </remarks>
    Public Function Update_Detail_Document(ByVal ds As dsXmldoc0) As Boolean


        Dim rowEnCours As dsXmldoc0.crmd_xmldocRow = ds.crmd_xmldoc.Rows(0)

        f_Raz_indicateurs()

        f_Set_tracabilite_datarow_UPDATE(rowEnCours)

        If Not Me.cf_Acceptation_subdoc_part(ds, rowEnCours.id_xmldoc) Then
            oDataBase.Rollback()
            Return False
        End If

        'debut de trasaction
        oDataBase.BeginTransaction()

        'controles avant acceptation 
        If Not Me.cf_Controles(rowEnCours) Then
            oDataBase.Rollback()
            Return False
        End If

        'MAJ des participations
        If Not Me.cf_Insert_or_Update_Clddoc_doc_part(ds) Then
            oDataBase.Rollback()
            Return False
        End If

        If Not Me.cf_Insert_or_Update_Clddoc_Doc(ds, rowEnCours.id_xmldoc, False) Then
            oDataBase.Rollback()
            Return False
        End If

        If Not oDataBase.Commit() Then
            Me._ErrorMsg = oDataBase.ErrorMsg
            Return False
        End If

        Return True

    End Function

    ''' <summary>
    ''' MAJ de la Table Xmldoc
    ''' </summary>
    ''' <param name="ds"></param>
    ''' <returns></returns>
    ''' <remarks>Cette opération force le verrou </remarks>
    Public Function Update_List_Detail_Document(ByVal ds As dsXmldoc0) As Boolean


        Dim rowEnCours As ReflexClient.Common.dsXmldoc0.crmd_xmldocRow = Nothing
        Dim nextid_lign As Integer = 0
        Dim nbrowtot As Integer = 0
        Dim indice As Integer = 0

        f_Raz_indicateurs()

        nextid_lign = 0
        nbrowtot = ds.crmd_xmldoc.Count - 1

        For indice = 0 To nbrowtot

            rowEnCours = ds.crmd_xmldoc.Rows(indice)

            f_Set_tracabilite_datarow_UPDATE(rowEnCours)

            If Not Me.cf_Acceptation_Document_Update(ds, rowEnCours.id_xmldoc, nextid_lign) Then Return False

            'controles avant acceptation
            If Not Me.cf_Controles(rowEnCours) Then Return False

        Next


        oDataBase.BeginTransaction()


        'MAJ des participations
        If Not Me.cf_Insert_or_Update_Clddoc_doc_part(ds) Then
            oDataBase.Rollback()
            Return False
        End If

        If Not Me.cf_Insert_or_Update_Clddoc_Doc(ds, -1, True) Then
            oDataBase.Rollback()
            Return False
        End If

        If Not oDataBase.Commit() Then
            Me._ErrorMsg = oDataBase.ErrorMsg
            Return False
        End If

        Return True

    End Function

    ''' <summary>
    ''' Enregistre les données sérialisées du document (données, version, date de mise à jour), seules.
    ''' </summary>
    Public Function Update_Serial_Data(ByVal p_id_Xmldoc As Integer, ByVal p_Serial_Data As String, ByVal p_Version_data As Integer, ByVal p_Date_maj_data As DateTime) As Boolean

        f_Raz_indicateurs()

        Dim ds As New dsXmldoc0
        Dim row As dsXmldoc0.crmd_xmldocRow = ds.crmd_xmldoc.Newcrmd_xmldocRow()
        row.id_xmldoc = p_id_Xmldoc
        ds.crmd_xmldoc.Rows.Add(row)
        ds.AcceptChanges()

        row.serial_data = p_Serial_Data
        row.version_data = p_Version_data
        row.date_maj_data = p_Date_maj_data

        If Not Me.oDataXmldoc.Update_Serial_Data(ds) Then
            Me._ErrorMsg = Me.oDataXmldoc.ErrorMsg
            Return False
        End If

        Return True
    End Function

    Public Sub Update_Date_consultation(ByVal p_Id_cle As Integer)
        Me.oDataGenerique.Update_Date_consultation(eSchemaTable.crmd_xmldoc, p_Id_cle)
    End Sub

    Public Sub Update_Date_visibilite_Reconstruction_Client()
        Me.oDataGenerique.Update_Date_visibilite_Reconstruction_Client(eSchemaTable.crmd_xmldoc)
    End Sub

#End Region
#End Region

#Region "Acceptation"

#Region "cf_Acceptation_Document avant MAJ"

    ''' <summary>
    ''' controles juste avant insertion
    ''' </summary>
    ''' <param name="x">le dataset à insérer</param>
    ''' <param name="p_id_Xmldoc">l'id_xmldoc principal</param>
    ''' <returns>TRUE si OK</returns>
    ''' <remarks></remarks>
    Private Function cf_Acceptation_subdoc_part(ByVal x As ReflexClient.Common.dsXmldoc0, ByVal p_id_Xmldoc As Integer) As Boolean

        Dim nextid_lign As Integer = 0
        For Each row As ReflexClient.Common.dsXmldoc0.crmd_xmldoc_partRow In x.crmd_xmldoc_part.Rows

            'seulement pour les lignes ajoutées
            If row.RowState = DataRowState.Added Then

                'calcul d'un nouvel id primaire si nextid_lign n'est pas valorisé
                If nextid_lign = 0 Then
                    nextid_lign = CInt(oDataBase.GetNextId(eSchemaTable.crmd_xmldoc_part))
                Else
                    nextid_lign = CInt(oDataBase.GetNextIdFollowing(eSchemaTable.crmd_xmldoc_part, nextid_lign))
                End If
                row.id_xmldoc_part = nextid_lign


                If row.id_xmldoc_part = 0 Then
                    Me._ErrorMsg = "Erreur d'attribution de l'identifiant de participation : " & oDataBase.ErrorMsg
                    Return False
                End If

                'récupérer l'id_xmldoc principal
                row.id_xmldoc = p_id_Xmldoc

            End If

        Next
        Return True

    End Function

    ''' <summary>
    ''' Acceptation des tables de Part 
    ''' </summary>
    ''' <param name="x">l'enregistrement à traiter</param>
    ''' <param name="p_id_Xmldoc">l'id_xmldoc principal</param>
    ''' <param name="p_nextid_lign">le dernier numéro de ligne attribué</param>
    ''' <returns>true si enregistrement Ok</returns>
    ''' <remarks></remarks>
    Private Function cf_Acceptation_Document_Update(ByVal x As ReflexClient.Common.dsXmldoc0,
                                                  ByVal p_id_Xmldoc As Integer, ByRef p_nextid_lign As Integer) As Boolean

        'ajout des nouvelles lignes 
        For Each row As ReflexClient.Common.dsXmldoc0.crmd_xmldoc_partRow In x.crmd_xmldoc_part.Rows

            If row.RowState = DataRowState.Added AndAlso row.id_xmldoc = p_id_Xmldoc Then

                If p_nextid_lign = 0 Then
                    p_nextid_lign = CInt(oDataBase.GetNextId(eSchemaTable.crmd_xmldoc_part))
                Else
                    p_nextid_lign = CInt(oDataBase.GetNextIdFollowing(eSchemaTable.crmd_xmldoc_part, p_nextid_lign))
                End If
                row.id_xmldoc_part = p_nextid_lign


                'controle générique ID valide
                If row.id_xmldoc_part = 0 Then
                    Me._ErrorMsg = "Erreur d'attribution de l'identifiant de participation : " & oDataBase.ErrorMsg
                    Return False
                End If

                'récupérer l'id_xmldoc principal
                row.id_xmldoc = p_id_Xmldoc

            End If
        Next

        Return True

    End Function


    Private Function cf_Insert_or_Update_Clddoc_doc_part(ByVal x As ReflexClient.Common.dsXmldoc0) As Boolean

        Dim dthAdded As ReflexClient.Common.dsXmldoc0.crmd_xmldoc_partDataTable = x.crmd_xmldoc_part.GetChanges(DataRowState.Added)
        Dim dthModif As ReflexClient.Common.dsXmldoc0
        Dim rowPARTENCOURS As ReflexClient.Common.dsXmldoc0.crmd_xmldoc_partRow

        If (dthAdded IsNot Nothing) Then


            For Each rowPARTENCOURS In dthAdded.Rows

                'créer les participations
                If Not Me.oAppModif.Trace_Add(eSchemaTable.crmd_xmldoc_part, rowPARTENCOURS.id_xmldoc_part) Then
                    Me._ErrorMsg = Me.oAppModif.ErrorMsg
                    Return False

                End If
            Next
        End If

        'MISE A JOUR DES CHAMPS
        dthModif = x.GetChanges(DataRowState.Modified)
        If dthModif IsNot Nothing AndAlso
            Not oAppModif.Extract_Changes(dthModif, eSchemaTable.crmd_xmldoc_part, -1, x.crmd_xmldoc_part.TableName, x.crmd_xmldoc_part.id_xmldoc_partColumn.ColumnName) Then
            Me._ErrorMsg = oAppModif.ErrorMsg
            Return False
        End If
        Return True

    End Function

    ''' <summary>
    '''  traitement de la table principale
    ''' </summary>
    ''' <param name="x">le dataset</param>
    ''' <param name="p_id_Xmldoc">id_xmldoc du document</param>
    ''' <param name="p_liste">true si traitement d'une liste de documents</param>
    ''' <returns>TRUE  - FAUX</returns>
    Private Function cf_Insert_or_Update_Clddoc_Doc(ByVal x As ReflexClient.Common.dsXmldoc0,
                                                   ByVal p_id_Xmldoc As Integer, Optional ByVal p_liste As Boolean = False) As Boolean

        If p_liste Then
            If Not Me.oAppModif.Extract_Changes(x, eSchemaTable.crmd_xmldoc, -1, x.crmd_xmldoc.TableName, "id_xmldoc") Then
                Me._ErrorMsg = Me.oAppModif.ErrorMsg
                Return False
            End If
        Else
            If Not Me.oAppModif.Extract_Changes(x, eSchemaTable.crmd_xmldoc, p_id_Xmldoc, x.crmd_xmldoc.TableName, "") Then
                Me._ErrorMsg = Me.oAppModif.ErrorMsg
                Return False
            End If
        End If

        If Not Me.oDataXmldoc.Update_Detail_xmldoc_et_Liste_part(x) Then
            Me._ErrorMsg = Me.oDataXmldoc.ErrorMsg
            Return False
        End If

        Return True
    End Function


#End Region

#End Region

#Region "Controles"

#Region "cf_"


    ''' <summary>
    ''' Controles avant enregistrement d'un document
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks>Fonction non réentrante a éviter pendant un insert </remarks>
    Private Function cf_Controles(ByVal lecrow As ReflexClient.Common.dsXmldoc0.crmd_xmldocRow) As Boolean

        Dim recherche_Id As Integer

        ' 1 - Un nom vide n'est pas autorisé
        If lecrow.lib_xmldoc.Trim.Length = 0 Then
            Me._ErrorMsg = Loc.GetText(Asy.IdRes, "MsgBox", "Err_DocLibVide")
            Return False
        End If


        'Controle d'unicité du Nom du document
        If Not Me.oDataXmldoc.GetId_ByLibelle(lecrow.lib_xmldoc, False) Then
            'echec du chargement
            Me._ErrorMsg = Me.oDataXmldoc.ErrorMsg
            Return False
        End If

        If lecrow.niveau_part = 2 Then
            If Not Me.oDataXmldoc.GetId_ByLibelle(lecrow.lib_xmldoc, True) Then
                Me._ErrorMsg = Me.oDataXmldoc.ErrorMsg
                Return False
            End If
        End If

        recherche_Id = Me.oDataXmldoc.Result_Id
        If recherche_Id > 0 And Not (recherche_Id = lecrow.id_xmldoc) Then
            Me._ErrorMsg = Loc.GetText(Asy.IdRes, "MsgBox", "Err_DocNom", lecrow.lib_xmldoc)
            Return False
        End If

        Return True
    End Function

    Public Function Exists_Document(ByVal p_row As ReflexClient.Common.dsXmldoc0.crmd_xmldocRow) As Boolean
        Return Not cf_Controles(p_row)
    End Function

    ''' <summary>
    ''' Vérifie si un document est modifiable par un User
    ''' </summary>
    ''' <param name="p_Id_user_prop">Id de l'utilisateur propriétaire du document</param>
    ''' <param name="p_Niveau_partage"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function Peut_modifier_document(p_Id_user_prop As Short, p_Niveau_partage As eNiveauPartageDoc) As Boolean

        Dim RetBool As Boolean


        If _oBag.UserInfo.SuperUser Then
            RetBool = True
            Return RetBool
        End If

        If p_Niveau_partage = eNiveauPartageDoc.lecture Then
            RetBool = False

        ElseIf p_Id_user_prop <> _Id_user Then
            RetBool = False

        Else
            RetBool = True

        End If


        Return RetBool

    End Function

    ''' <summary>
    ''' Visibilité du bouton de partage --> pas de modification du niveau de partage , pas du doc lui même
    ''' </summary>
    ''' <param name="p_Id_user_prop">user_prop (qui est le créateur et/ou propriétaire du doc)</param>
    ''' <param name="p_Niveau_partage">Niveau de partage du document</param>
    ''' <returns>true si modif possible</returns>
    ''' <remarks></remarks>
    Public Function Bouton_partage_est_visible(p_Id_user_prop As Short, p_Niveau_partage As eNiveauPartageDoc) As Boolean

        Dim RetBool As Boolean

        If _oBag.UserInfo.SuperUser Then
            RetBool = True

        ElseIf p_Niveau_partage <> eNiveauPartageDoc.lecture Then
            RetBool = True

        Else
            RetBool = False

        End If
        Return RetBool

    End Function

#End Region
#End Region


#Region "Partage"
    ''' <summary>
    ''' mise à jour du Dt temporisé pour les users/collaborateur cochés
    ''' </summary>
    ''' <param name="ds">Le dataset de manipulation</param>
    ''' <param name="p_list_groupes_et_users">La liste des groupes et personnes cochés</param>
    ''' <remarks></remarks>
    Public Sub Update_Datatable_Detail_Partage(ds As dsXmldoc0, p_list_groupes_et_users As List(Of Tuple(Of Short, Integer)))

        Dim rowXmldoc As ReflexClient.Common.dsXmldoc0.crmd_xmldocRow
        Dim nbrow = ds.crmd_xmldoc.Count

        If nbrow = 0 Then
            Exit Sub
        End If

        rowXmldoc = ds.crmd_xmldoc.Item(0)

        ds.crmd_xmldoc_part.Annuler_Tout()

        If rowXmldoc.niveau_part_enum <> eNiveauPartageDoc.Particulier Then
            Exit Sub
        End If

        'pour chaque groupe sélectionné
        'enregistrer les paticipations
        Dim id_table_row As ReflexClient.Common.dsXmldoc0.crmd_xmldoc_partRow
        For Each line In p_list_groupes_et_users

            'recherche si la ligne existe déjà
            id_table_row = ds.crmd_xmldoc_part.FindByTableAndRow(line.Item1, line.Item2)

            If id_table_row Is Nothing Then
                'création de la nouvelle ligne 
                id_table_row = ds.crmd_xmldoc_part.AddNewRow(CByte(_Id_env))

                id_table_row.id_xmldoc = rowXmldoc.id_xmldoc
                id_table_row.id_table = line.Item1
                id_table_row.id_enreg = line.Item2

            Else
                'cette ligne existe déjà --> on la remet dans son etat initial --> passante
                id_table_row.annule = False
            End If

        Next

    End Sub

    ''' <summary>
    ''' modifier la datatable de participation pour tous les xmldoc présents dans le dataset
    ''' </summary>
    ''' <param name="ds"></param>
    ''' <param name="p_list_groupes_et_users"></param>
    ''' <remarks></remarks>
    Public Sub Update_Datatable_List_Detail_Partage(ds As dsXmldoc0, p_list_groupes_et_users As List(Of Tuple(Of Short, Integer)))

        Dim nbrow As Integer = ds.crmd_xmldoc.Count
        Dim dr_doc As ReflexClient.Common.dsXmldoc0.crmd_xmldocRow
        If nbrow < 2 Then
            Return

        End If

        Try
            dr_doc = ds.crmd_xmldoc.Rows(0)
        Catch ex As Exception
            Exit Sub
        End Try

        If dr_doc.niveau_part_enum <> eNiveauPartageDoc.Particulier Then
            ds.crmd_xmldoc_part.Annuler_Tout()
            Exit Sub
        End If

        Dim nbRowTot = ds.crmd_xmldoc.Count - 1
        For indice = 0 To nbRowTot

            Try
                dr_doc = ds.crmd_xmldoc.Rows(indice)
            Catch ex As Exception
                Continue For
            End Try

            Dim maxuser = p_list_groupes_et_users.Count - 1

            Dim rowuser As Tuple(Of Short, Integer)
            Dim indice_coll As Integer = 0

            'Pour chacune des lignes cochées
            While indice_coll <= maxuser
                rowuser = p_list_groupes_et_users.Item(indice_coll)

                'Controle que les lignes sont cochées
                Dim dr_partExist = ds.crmd_xmldoc_part.FindByXmldocTableAndRow(dr_doc.id_xmldoc, rowuser.Item1, rowuser.Item2)
                If dr_partExist Is Nothing Then
                    'creer la nouvelle ligne
                    Dim dr_Part = ds.crmd_xmldoc_part.AddNewRow(CByte(_Id_env))
                    dr_Part.id_xmldoc = dr_doc.id_xmldoc
                    dr_Part.id_table = rowuser.Item1
                    dr_Part.id_enreg = rowuser.Item2
                End If
                indice_coll += 1

            End While
        Next
    End Sub

#End Region


#Region "cf_maj-del_"


    Public Function Remove_Document(ByVal p_id_xmldoc As Integer) As Boolean

        'Local Dataset
        Dim ds As New dsXmldoc0
        Dim row As ReflexClient.Common.dsXmldoc0.crmd_xmldocRow
        'réinitialiser les valeurs de colonne
        ds.crmd_xmldoc.IdentifyColumns()
        ds.crmd_xmldoc_part.IdentifyColumns()

        f_Raz_indicateurs()

        If Me.oDataXmldoc.Fill_Detail_Xmldoc_et_Liste_part(ds, p_id_xmldoc) Then
        Else
            Me._ErrorMsg = Me.oDataXmldoc.ErrorMsg
            Return False
        End If

        row = ds.crmd_xmldoc.Rows(0)

        'suppression logique donc on garde le doc 
        row.annule = True
        row.Setserial_dataNull()

        ' Mise a jour du num version
        row.version_data = 0
        row.Setdate_maj_dataNull()

        f_Set_tracabilite_datarow_UPDATE(row)

        ds.crmd_xmldoc_part.Annuler_Tout()

        oDataBase.BeginTransaction()

        If Not Me.cf_Insert_or_Update_Clddoc_doc_part(ds) Then
            oDataBase.Rollback()
            Return False
        End If

        If Not Me.cf_Insert_or_Update_Clddoc_Doc(ds, p_id_xmldoc, False) Then
            oDataBase.Rollback()
            Return False
        End If

        If Not oDataBase.Commit() Then
            Me._ErrorMsg = oDataBase.ErrorMsg
            Return False
        End If

        Return True

    End Function

#Region "Edtion documents and related tools"
    Public Function Changer_Date_Document_Cube(p_ancienne_annee_Ref As Integer, p_nouvelle_annee_Ref As Integer) As Boolean


        Dim anneeDiff As Integer
        Dim annee_ref As Integer
        Dim dateRefDate As Date
        Dim dsListe As DataSet

        f_Raz_indicateurs()

        If _id_domaine_principal <> 2 Then
            Me._ErrorMsg = "Cette opération n'est pas autorisée pour ce domaine."
            Return False
        End If

        If (p_nouvelle_annee_Ref <= p_ancienne_annee_Ref) Then

            Me._ErrorMsg = "La saisie d'une année inférieur pour la nouvelle année de référence n'est pas autorisée."
            Return False
        End If

        Dim dateRef As Object = Me.oDataGenerique.ExecuteScalar("SELECT DATEREF_DOC_CUB FROM " & ReflexClient.DataLayer.claDataRoot.glsch_dbo_env_base & "tb_uti_base WITH (NOLOCK)")
        If dateRef Is Nothing Then
            Me._ErrorMsg = "Erreur de lecture SQL: " & Me.oDataGenerique.ErrorMsg
            Return False
        End If

        dateRefDate = Convert.ToDateTime(dateRef)
        annee_ref = dateRefDate.Year

        'l'année de référence en base doit être la nouvelle année
        If annee_ref <> p_nouvelle_annee_Ref Then
            Me._ErrorMsg = "L'année de référence enregistrée ne correspond pas : " & annee_ref.ToString()
            Return False
        End If

        anneeDiff = p_nouvelle_annee_Ref - p_ancienne_annee_Ref

        dsListe = New DataSet
        Me.oDataXmldoc.Admin_Fill_Liste_Xmldoc_Complete_Domaine(dsListe)


        For Each row As DataRow In dsListe.Tables(0).Rows

            'charge le cube , le modifier , le sauvegarder en table 
            If Not Me.cf_Change_doc_cube(row, anneeDiff) Then
                Return False
            End If

        Next

        'mettre a jour la table des dates des contraintes causes et effets
        For i = 0 To 5
            oDataBase.Executer_Commande(String.Format(My.Resources.sql_MEL_document, p_ancienne_annee_Ref - i, p_nouvelle_annee_Ref - i))
        Next

        Return True
    End Function


    ''' <summary>
    '''  Décale l'année de référence du cube d'un document
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks><meta_par>===Mode d'emploi===
    ''' 1° Controles
    ''' 2° Sauvegarde 
    ''' </meta_par></remarks>
    Private Function cf_Change_doc_cube(browdoc As DataRow, ByVal ancienneref As Integer) As Boolean

        Dim DocCubeFunc As New claCubeDoc(eTypeCube.Live)
        Dim datemodifie As Date
        Dim anneeref As Integer
        Dim newref As Integer
        Dim id_xmldoc As Integer
        Dim serial As String
        Dim libxmldoc As String
        Dim ds As dsXmldoc0

        id_xmldoc = CInt(browdoc.Item("id_xmldoc"))
        serial = CStr(browdoc.Item("serial"))
        libxmldoc = CStr(browdoc.Item("lib_xmldoc"))

        'charger le xml
        DocCubeFunc.XmlManager.Deserialiser(serial)
        DocCubeFunc.Fichier_XML_Lire()

        If DocCubeFunc.ConfigTableau.DateRef_Choix <> 3 Then
            Return True
        End If

        datemodifie = DocCubeFunc.ConfigTableau.DateRef_Date
        anneeref = datemodifie.Year

        'modifier le serialiseur
        newref = anneeref + ancienneref

        DocCubeFunc.ConfigTableau.DateRef_Date = New DateTime(newref, datemodifie.Month, datemodifie.Day)

        For indice = 0 To 5
            libxmldoc = libxmldoc.Replace("STUDY " & (anneeref - indice).ToString(), "STUDY " & (newref - indice).ToString())
        Next

        'serialiser
        DocCubeFunc.Fichier_XML_Sauver()
        serial = DocCubeFunc.XmlManager.Serialiser()

        'sauvegarder le document avec le nouveau cube
        ds = New dsXmldoc0
        ds.crmd_xmldoc.IdentifyColumns()
        ds.crmd_xmldoc_part.IdentifyColumns()

        If Not Me.Fill_Detail_Document(ds, id_xmldoc) Then Return False

        Dim crowd As dsXmldoc0.crmd_xmldocRow = ds.crmd_xmldoc.Rows(0)
        crowd.lib_xmldoc = libxmldoc
        crowd.serial = serial

        Return Update_Detail_Document(ds)

    End Function
#End Region
#End Region

End Class
