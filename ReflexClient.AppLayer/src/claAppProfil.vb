' Manages user profiles at the application level. It loads profile lists and details through
' claDataProfil, builds new profile, field and registry rows in a dsProfil1 dataset, validates
' them, and saves them inside database transactions. Fill_Detail_Profil keeps the loaded dataset
' in _dsProfil. The read-side queries TestRegistre, GetRegistreTransformation and
' Est_Champ_Visible all read that cached dataset, so they need a successful detail load first.
' Saving follows a fixed order: open a transaction, run Controle_Valeur_Enregistrements, assign
' identifiers, call the data layer's Update, then commit or roll back. Failures are reported as a
' False result, with the text in the inherited _ErrorMsg.
Imports ReflexClient.Common
Imports ReflexClient.DataLayer
Imports CalreVo.Kernel

Public Class claAppProfil
    Inherits claAppRoot

    ' Définition de la couche Data
    Dim _data As New claDataProfil(_Id_env, oDataBase)
    ''' <summary>
    ''' Holds the detail dataset last loaded by Fill_Detail_Profil and is Nothing until then. The
    ''' registry and visibility queries read it, so calling them before a successful detail load
    ''' throws a NullReferenceException.
    ''' </summary>
    Dim _dsProfil As dsProfil1


    ''' <summary>Constructeur avec paramétre </summary>
    Public Sub New(p_Bag As claBag)
        MyBase.New(p_Bag)
    End Sub

#Region "Gestion Profil"

    ''' <summary>
    ''' Retourne la liste des profils 
    ''' </summary>
    Public Function Fill_Liste_Profil(ByVal p_ds As dsProfil1, Optional ByVal p_blnTous As Boolean = False) As Boolean
        ' Clearing first means the dataset only holds this call's result. On a data-layer failure
        ' the dataset is left empty or partly filled, and False is returned.
        p_ds.Clear()
        If Not _data.Fill_Liste_Profil(p_ds, p_blnTous) Then
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Retourne le détail d'un profil
    ''' </summary>
    Public Function Fill_Detail_Profil(ByRef p_ds As dsProfil1, p_Id_Profil As Integer) As Boolean
        ' The dataset is emptied before the load so the reference cached below never mixes rows of
        ' two profiles.
        p_ds.Clear()
        If Not _data.Fill_Detail_Profil(p_ds, p_Id_Profil) Then
            Return False
        End If
        ' The reference is stored only when the load succeeds, and it is the caller's own object,
        ' not a copy. Later edits the caller makes through p_ds are therefore what TestRegistre,
        ' GetRegistreTransformation and Est_Champ_Visible see.
        _dsProfil = p_ds
        Return True
    End Function

    ''' <summary>
    ''' Retourne un Dataset contenant une nouvelle ligne à ajouter 
    ''' </summary>
    Public Sub New_Profil(ByRef p_ds As dsProfil1)
        Dim row As dsProfil1.crmp_profilRow
        ' Clears the whole dataset, so any profile, field or registry rows already loaded in p_ds
        ' are discarded and the result holds exactly one new profile row.
        p_ds.Clear()
        row = p_ds.crmp_profil.Newcrmp_profilRow()
        ' Defaults come from the data layer before the row is attached. Its id_profil must still
        ' be 0 when validated, because Controle_Valeur_Enregistrements_Profil rejects an added
        ' profile row with a non-zero id.
        _data.Init_Row_Profil(row)
        p_ds.crmp_profil.Addcrmp_profilRow(row)
    End Sub

    ''' <summary>
    ''' Retourne un Dataset contenant une nouvelle ligne à ajouter 
    ''' </summary>
    Public Sub New_Profil_Regis(ByRef p_ds As dsProfil1,
                                ByRef p_Row As dsProfil1.crmp_profil_regisRow,
                                ByRef p_id_profil_regis As Integer)

        ' Updates p_id_profil_regis by reference before the row is built, so the caller gets back
        ' the id just used and can pass the same variable for the next row.
        GetNextIdProfilRegis(p_id_profil_regis)
        p_Row = p_ds.crmp_profil_regis.Newcrmp_profil_regisRow()
        _data.Init_Row_Profil_Regis(p_Row)
        p_Row.id_profil_regis = p_id_profil_regis
        p_ds.crmp_profil_regis.Addcrmp_profil_regisRow(p_Row)

    End Sub

    ''' <summary>
    ''' Retourne l'id profil_regis à utiliser 
    ''' </summary>
    Public Sub GetNextIdProfilRegis(ByRef p_id_profil_regis As Integer)

        ' -1 signals the first row: the next id is fetched from the database once, and every later
        ' call only adds 1 locally. Example: starting at -1 with the store returning 40, three
        ' calls give 40, 41 and 42.
        If p_id_profil_regis = -1 Then
            p_id_profil_regis = oDataBase.GetNextId(eSchemaTable.crmp_profil_regis)
        Else
            p_id_profil_regis += 1
        End If

    End Sub

    ''' <summary>
    ''' Retourne un Dataset contenant une nouvelle ligne à ajouter 
    ''' </summary>
    Public Function New_Profil_Champ(ByRef p_ds As dsProfil1,
                                     ByRef p_Row As dsProfil1.crmp_profil_champRow,
                                     p_id_Profil As Integer,
                                     ByRef p_id_profil_champ As Integer) As Boolean

        ' Uses the same id scheme as GetNextIdProfilRegis: -1 fetches the next id from the
        ' database, and any other value is incremented by one, so the caller keeps the variable
        ' between calls.
        If p_id_profil_champ = -1 Then
            p_id_profil_champ = oDataBase.GetNextId(eSchemaTable.crmp_profil_champ)
        Else
            p_id_profil_champ += 1
        End If

        p_Row = p_ds.crmp_profil_champ.Newcrmp_profil_champRow()
        _data.Init_Row_Profil_Champ(p_Row)
        p_Row.id_profil_champ = p_id_profil_champ
        p_Row.id_profil = p_id_Profil
        ' Type relation and table start at 0. Controle_Valeur_Enregistrements_Profil_Champ refuses
        ' id_table 0, so the caller has to set a real table before saving.
        p_Row.id_type_relation = 0
        p_Row.id_table = 0
        p_ds.crmp_profil_champ.Addcrmp_profil_champRow(p_Row)
        ' No path returns False; an exception from the database or the dataset propagates to the
        ' caller.
        Return True
    End Function

    ''' <summary>
    ''' Ajout d'un profil
    ''' </summary>
    Public Function Add_Detail_Profil(ByRef p_ds As dsProfil1) As Boolean
        Dim _Row As dsProfil1.crmp_profilRow
        Dim id_profil As Integer

        Try
            ' From here every exit either rolls back or commits, including the exception path in
            ' the Catch below.
            oDataBase.BeginTransaction()
            ' Row 0 is taken as the profile to insert. If the profile table is empty the indexer
            ' throws, and the Catch rolls back and returns False with the exception text.
            _Row = p_ds.crmp_profil(0)

            ' Validation must run before the new id is assigned.
            ' Controle_Valeur_Enregistrements_Profil rejects an added row whose id_profil is not
            ' 0, so swapping these steps would make every insert fail.
            If Not Controle_Valeur_Enregistrements(p_ds) Then
                oDataBase.Rollback()
                Return False
            End If

            ' The id is drawn only after validation has passed and while the transaction is open.
            id_profil = oDataBase.GetNextId(eSchemaTable.crmp_profil)

            ' Each registry row in the dataset is stamped with the new id before Update, so the
            ' rows are saved under the new profile.
            For Each RowLie As dsProfil1.crmp_profil_regisRow In p_ds.crmp_profil_regis.Rows
                RowLie.id_profil = id_profil
            Next


            _Row.id_profil = id_profil

            If Not _data.Update(p_ds) Then
                oDataBase.Rollback()
                ' The message is taken from the data layer object.
                Me._ErrorMsg = _data.ErrorMsg
                Return False
            End If

            oDataBase.Commit()

        Catch ex As Exception
            oDataBase.Rollback()
            Me._ErrorMsg = ex.Message
            Return False
        End Try
        Return True
    End Function


    ''' <summary>
    ''' Mise à jour d'un profil
    ''' </summary>
    Public Function Update_Detail_Profil(ByRef p_ds As dsProfil1) As Boolean
        Dim _Row As dsProfil1.crmp_profilRow = Nothing

        ' Pas de ligne à mettre à jour
        ' Dans ce cas sortie immédiate
        If p_ds.crmp_profil.Rows.Count <= 0 Then
            Return False
        End If
        ' An empty profile table returned False above without setting _ErrorMsg; otherwise row 0
        ' is the profile to save.
        _Row = p_ds.crmp_profil(0)

        ' OrElse lets an active profile skip the user check. An inactive profile may only be saved
        ' when no user is attached, and DesactiverProfil_Check_User then leaves the list of
        ' blocking users in _ErrorMsg. This runs before the transaction opens, so a refusal needs
        ' no rollback.
        If Not (_Row.actif OrElse DesactiverProfil_Check_User(_Row.id_profil)) Then
            Return False
        End If

        Try
            oDataBase.BeginTransaction()

            If Not Controle_Valeur_Enregistrements(p_ds) Then
                oDataBase.Rollback()
                Return False
            End If
            If Not _data.Update(p_ds) Then
                oDataBase.Rollback()
                ' Unlike Add_Detail_Profil, the message here is read from the database object
                ' rather than from the data layer.
                _ErrorMsg = oDataBase.ErrorMsg
                Return False
            End If
            oDataBase.Commit()
        Catch ex As Exception
            oDataBase.Rollback()
            _ErrorMsg = ex.Message
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Suppression des champs profil d'un numéro de champ
    ''' </summary>
    Public Function Remove_Profil_Champ_ByNumChamp(p_id_table As eProfilTable,
                                                   p_num_champ As Integer) As Boolean
        f_Raz_indicateurs()
        ' The delete is handed whole to the data layer, with no transaction opened by this class.
        ' On failure, the data layer's message is copied.
        If Not _data.Remove_Profil_Champ_ByNumChamp(p_id_table, p_num_champ) Then
            Me._ErrorMsg = _data.ErrorMsg
            Return False
        End If
        Return True
    End Function


    ''' <summary>
    ''' Controle de validité pour la désactivation
    ''' </summary>
    Public Function Desactiver_Profil(p_id_profil As Integer) As Boolean

        Dim bln As Boolean

        f_Raz_indicateurs()

        ' The user check runs first and outside any transaction. A profile still assigned to users
        ' is refused with the user list in _ErrorMsg, and no transaction is opened.
        bln = DesactiverProfil_Check_User(p_id_profil)
        If bln <> True Then
            Return False
        End If

        ' The transaction covers only the data-layer deactivation.
        oDataBase.BeginTransaction()
        If Not _data.Desactiver_Profil(p_id_profil) Then
            Me._ErrorMsg = _data.ErrorMsg
            oDataBase.Rollback()
            Return False
        End If

        ' The method returns Commit's own Boolean, so a failed commit also gives False.
        Return oDataBase.Commit

    End Function


    ''' <summary>
    ''' Contrôles pour désactiver profil
    ''' </summary>
    Private Function DesactiverProfil_Check_User(ByVal p_id_profil As Integer) As Boolean
        ' Returns True only when no user is attached to the profile. The Do ... Loop runs once,
        ' and each Exit Do acts as a jump to the single return.
        Dim bln As Boolean

        ' This local shadows the class field _data, so the user query goes through a claDataUser
        ' built on the same oDataBase object.
        Dim _data As New DataLayer.claDataUser(oDataBase)
        Dim _ds As New dsUser1
        Dim _dsAdmin As New dsUser0

        Dim _Row As dsUser1.crmp_userRow

        Dim nbTotalUser As Integer
        Dim iMaxBoucle As Integer
        Dim iBoucle As Integer

        ' Whatever the fill leaves in _ds.crmp_user drives the checks below. An empty table counts
        ' as no users and passes.
        _data.Fill_Liste_User_ByProfil(_ds, p_id_profil)

        bln = False

        ' Contrôles alertes
        '------------------
        Do
            nbTotalUser = _ds.crmp_user.Count

            ' With exactly one user, the message names that user and bln stays False.
            If nbTotalUser = 1 Then
                _Row = _ds.crmp_user(0)
                _ErrorMsg = Loc.GetText(Asy.IdRes, "25", "7", New String() {_Row.nom_prenom_user})
                Exit Do
            End If

            If nbTotalUser > 1 Then

                _ErrorMsg = Loc.GetText(Asy.IdRes, "25", "8")
                ' At most five names are listed, at indexes 0 through Min(count - 1, 4). Example:
                ' with 8 users this is Min(7, 4) = 4, so rows 0 to 4 are named, and the extra line
                ' below reports 8 - 5 = 3 users not shown.
                iMaxBoucle = System.Math.Min(_ds.crmp_user.Count - 1, 4) ' Affiche 5 utilisateurs

                For iBoucle = 0 To iMaxBoucle Step 1

                    _Row = _ds.crmp_user(iBoucle)
                    _ErrorMsg = _ErrorMsg & Environment.NewLine & "" & _Row.nom_prenom_user

                Next

                If nbTotalUser > 5 Then
                    _ErrorMsg = _ErrorMsg & Environment.NewLine & Loc.GetText(Asy.IdRes, "25", "6", New String() {(nbTotalUser - 5).ToString})
                End If

                bln = False
                Exit Do
            End If


            ' Reached only when the count is 0.
            bln = True
            Exit Do
        Loop

        Return bln

    End Function

#End Region

#Region "Gestion des clients Excel"
    ''' <summary>
    ''' Retourne la liste des Colonnes 
    ''' </summary>
    Public Function Charge_DataTable_Num_Champ(p_id_table As Integer, ByRef p_ds As dsProfil1, ByRef p_Datas As DataTable) As Boolean
        Dim _Row As dsProfil1.data_ChampRow

        ' Copies num_champ, lib_champ and opt_invisible from each source row and tags the copy
        ' with p_id_table, so the source table must have these three columns. data_Champ is not
        ' cleared first, so repeated calls append.
        For Each RowEtat As DataRow In p_Datas.Rows
            _Row = p_ds.data_Champ.Newdata_ChampRow()
            _Row.num_champ = RowEtat.Item("num_champ")
            _Row.lib_champ = RowEtat.Item("lib_champ")
            _Row.opt_invisible = RowEtat.Item("opt_invisible")
            _Row.id_table = p_id_table
            p_ds.data_Champ.Adddata_ChampRow(_Row)
        Next
        _Row = Nothing
        ' Always True; a missing column or an incompatible value throws instead.
        Return True
    End Function

    ''' <summary>
    ''' Retourne la liste des Données 
    ''' </summary>
    Public Function Charge_DataTable_Type_Relation(ByRef p_ds As dsProfil1) As Boolean
        Dim _drRow As dsProfil1.data_Type_RelationRow
        ' Rebuilds the list from a fixed set on each call: ids 0 to 6 with localized labels. Rows
        ' are added in the order 0, 1, 2, 3, 4, 6, 5.
        p_ds.data_Type_Relation.Clear()

        ' Type relation
        ' Null
        _drRow = p_ds.data_Type_Relation.Newdata_Type_RelationRow()
        ' Id 0 is the type that New_Profil_Champ gives new field rows and the only type
        ' Est_Champ_Visible filters on.
        _drRow.id_type_relation = 0
        _drRow.lib_type_relation = Loc.GetText(Asy.IdRes, "17", "7")    'Tous
        p_ds.data_Type_Relation.Adddata_Type_RelationRow(_drRow)
        ' Relation
        _drRow = p_ds.data_Type_Relation.Newdata_Type_RelationRow()
        _drRow.id_type_relation = 1
        _drRow.lib_type_relation = Loc.GetText(Asy.IdRes, "17", "2")    'Relation
        p_ds.data_Type_Relation.Adddata_Type_RelationRow(_drRow)
        ' Contacts Individu (Profil ajouté pour privilége efficience)
        _drRow = p_ds.data_Type_Relation.Newdata_Type_RelationRow()
        _drRow.id_type_relation = 2
        _drRow.lib_type_relation = Loc.GetText(Asy.IdRes, "17", "6")       'Contact Individu Fusion Obligatoire
        p_ds.data_Type_Relation.Adddata_Type_RelationRow(_drRow)
        ' Vérifier 
        _drRow = p_ds.data_Type_Relation.Newdata_Type_RelationRow()
        _drRow.id_type_relation = 3
        _drRow.lib_type_relation = Loc.GetText(Asy.IdRes, "17", "3")       'Vérifier
        p_ds.data_Type_Relation.Adddata_Type_RelationRow(_drRow)
        ' Controles
        _drRow = p_ds.data_Type_Relation.Newdata_Type_RelationRow()
        _drRow.id_type_relation = 4
        _drRow.lib_type_relation = Loc.GetText(Asy.IdRes, "17", "1")      'Contrôles
        p_ds.data_Type_Relation.Adddata_Type_RelationRow(_drRow)
        ' Export
        _drRow = p_ds.data_Type_Relation.Newdata_Type_RelationRow()
        ' Added before id 5, so the table order differs from the id order.
        _drRow.id_type_relation = 6
        _drRow.lib_type_relation = Loc.GetText(Asy.IdRes, "17", "5")     'Export 
        p_ds.data_Type_Relation.Adddata_Type_RelationRow(_drRow)
        ' Conseil
        _drRow = p_ds.data_Type_Relation.Newdata_Type_RelationRow()
        _drRow.id_type_relation = 5
        _drRow.lib_type_relation = Loc.GetText(Asy.IdRes, "17", "4")      'Conseil
        p_ds.data_Type_Relation.Adddata_Type_RelationRow(_drRow)

        Return True
    End Function

    ''' <summary>
    ''' Retourne la liste des tables dont un profil peut masquer des champs
    ''' </summary>
    Public Function Charger_DataTable_Table_Profil(ByRef p_ds As dsProfil1) As Boolean
        ' Cleared, then refilled with three entries in a fixed order: societe, etablissement,
        ' meta_societe.
        p_ds.data_Table.Clear()
        Ajouter_Table_Profil(p_ds, eProfilTable.societe, Loc.GetText(Asy.IdRes, "lib_table_societe", "Société"))
        Ajouter_Table_Profil(p_ds, eProfilTable.etablissement, Loc.GetText(Asy.IdRes, "lib_table_etablissement", "Etablissement"))
        Ajouter_Table_Profil(p_ds, eProfilTable.meta_societe, Loc.GetText(Asy.IdRes, "lib_table_meta_societe", "Champs personnalisés société"))
        Return True
    End Function

    Private Sub Ajouter_Table_Profil(ByRef p_ds As dsProfil1, ByVal p_Table As eProfilTable, ByVal p_Libelle As String)
        Dim _drRow As dsProfil1.data_TableRow = p_ds.data_Table.Newdata_TableRow()
        ' The enum value is stored as a Short key, and lib_table is set by column name.
        _drRow.id_table = CShort(p_Table)
        _drRow("lib_table") = p_Libelle
        p_ds.data_Table.Adddata_TableRow(_drRow)
    End Sub

    ''' <summary>
    ''' Le champ (table, type de relation, numéro) n'est pas déjà réglé par une autre ligne du profil
    ''' </summary>
    Public Function Controle_Unicite_Champ_Profil(ByRef p_Row As dsProfil1.crmp_profil_champRow,
                                                  p_id_table As Integer,
                                                  p_id_type_relation As Integer,
                                                  p_num_champ As Integer,
                                                  p_id_profil As Integer) As Boolean
        ' Scans every row of the table that owns p_Row, skipping p_Row itself and deleted rows,
        ' whose column values cannot be read. The values tested come from the parameters, not from
        ' p_Row, so proposed values can be checked before they are written. Only rows in the
        ' dataset are compared. Example: a row with id_profil 3, table 1, relation 0 and field 12
        ' makes a call with 3, 1, 0, 12 return False.
        For Each _Row As dsProfil1.crmp_profil_champRow In p_Row.Table.Rows
            If _Row Is p_Row OrElse _Row.RowState = DataRowState.Deleted Then Continue For
            If _Row.id_profil = p_id_profil AndAlso _Row.id_table = p_id_table AndAlso
               _Row.id_type_relation = p_id_type_relation AndAlso _Row.num_champ = p_num_champ Then
                Return False
            End If
        Next
        Return True
    End Function

    ''' <summary>
    ''' Validates every profile row in the dataset, then its child field rows and registry rows
    ''' reached through the dataset relations, and stops at the first failure. On failure, _ErrorMsg
    ''' holds a localized text built from the profile label and the failing check's message.
    ''' </summary>
    Public Function Controle_Valeur_Enregistrements(ByRef p_ds As dsProfil1) As Boolean

        Dim _RowProfil As dsProfil1.crmp_profilRow

        Dim _Row As dsProfil1.crmp_profil_champRow
        Dim _RowLie As dsProfil1.crmp_profil_regisRow
        Dim _RowC As dsProfil1.crmp_profil_champRow()
        Dim _RowLc As dsProfil1.crmp_profil_regisRow()

        For Each _RowProfil In p_ds.crmp_profil.Rows
            ' Contrôle du profil
            If Not Controle_Valeur_Enregistrements_Profil(_RowProfil) Then
                Me._ErrorMsg = Loc.GetText(Asy.IdRes, "", "", New String() {_RowProfil.lib_profil}) & "" & _ErrorMsg
                Return False
            End If

            ' Contrôle des champs du profil
            _RowC = _RowProfil.Getcrmp_profil_champRows
            For Each _Row In _RowC
                If Not Controle_Valeur_Enregistrements_Profil_Champ(_Row) Then
                    Me._ErrorMsg = Loc.GetText(Asy.IdRes, "", "", New String() {_RowProfil.lib_profil, _ErrorMsg})
                    Return False
                End If
            Next

            ' Contrôle du registre du profil
            _RowLc = _RowProfil.Getcrmp_profil_regisRows
            For Each _RowLie In _RowLc
                If Not Controle_Valeur_Enregistrements_Profil_Regis(_RowLie) Then
                    Me._ErrorMsg = Loc.GetText(Asy.IdRes, "", "", New String() {_RowProfil.lib_profil, _ErrorMsg})
                    Return False
                End If
            Next
        Next

        Return True
    End Function

    ''' <summary>
    ''' Contrôle des valeurs d'un enregistrement profil
    ''' </summary>
    Private Function Controle_Valeur_Enregistrements_Profil(ByRef p_Row As dsProfil1.crmp_profilRow) As Boolean
        Dim bln As Boolean

        ' An added row must still have id_profil 0; otherwise False is returned at once and
        ' _ErrorMsg is left as it was. Add_Detail_Profil relies on this by validating before it
        ' assigns the new id. Rows that are not in the Added state are not subject to this rule.
        bln = (p_Row.id_profil <> 0 And p_Row.RowState = DataRowState.Added)
        If bln Then
            Return False
        End If

        ' The Do ... Loop runs once. Each failing check sets _ErrorMsg and leaves with bln False,
        ' and only reaching the end sets it True.
        Do
            ' nom
            ' Obligatoire
            If p_Row.lib_profil.Trim.Length = 0 Then
                _ErrorMsg = Loc.GetText(Asy.IdRes, "", "")
                Exit Do
            End If
            ' Doublon 
            If p_Row.RowState = DataRowState.Added Then
                If _data.GetId_ByProfil(p_Row.lib_profil) Then
                    _ErrorMsg = Loc.GetText(Asy.IdRes, "29", "4", New String() {p_Row.lib_profil})
                    Exit Do
                End If
            End If
            bln = True
            Exit Do
        Loop
        Return bln
    End Function

    ''' <summary>
    ''' Contrôle des valeurs d'un champs profil
    ''' </summary>
    Private Function Controle_Valeur_Enregistrements_Profil_Champ(ByRef p_Row As dsProfil1.crmp_profil_champRow) As Boolean
        Dim bln As Boolean

        bln = False

        ' Checks run in this order: a table is set, an id is set, and habilitation is 0, 1 or 2.
        ' The first failure decides the message, and Or evaluates both range tests.
        Do
            ' id_table
            ' Obligatoire
            If p_Row.id_table = 0 Then
                _ErrorMsg = Loc.GetText(Asy.IdRes, "23", "18", New String() {p_Row.id_profil.ToString})
                Exit Do
            End If

            ' id_profil_champ
            ' Obligatoire
            If p_Row.id_profil_champ = 0 Then
                _ErrorMsg = Loc.GetText(Asy.IdRes, "23", "19", New String() {p_Row.id_profil.ToString, p_Row.id_table.ToString})
                Exit Do
            End If

            ' ID HABILITATION
            If p_Row.habilitation < 0 Or p_Row.habilitation > 2 Then
                ' HABILITATION INCONNU
                _ErrorMsg = Loc.GetText(Asy.IdRes, "", "", New String() {p_Row.id_profil.ToString, p_Row.id_table.ToString})
                Exit Do
            End If

            bln = True
            Exit Do
        Loop
        Return bln
    End Function

    ''' <summary>
    ''' Contrôle des valeurs d'une clé du registre profil
    ''' </summary>
    Private Function Controle_Valeur_Enregistrements_Profil_Regis(ByRef p_Row As dsProfil1.crmp_profil_regisRow) As Boolean
        Dim bln As Boolean

        bln = False
        ' Checks run in this order: cle is not blank, valeur is not blank, the trimmed valeur is
        ' "0" or "1", and for added rows no key with the same cle already exists for the profile
        ' in the store. Example: a valeur of " 1 " passes, because these tests trim it.
        Do

            ' cle
            ' Obligatoire
            If p_Row.cle.Trim.Length > 0 Then
            Else
                _ErrorMsg = Loc.GetText(Asy.IdRes, "23", "2")
                Exit Do
            End If
            ' valeur
            ' obligatoire
            If p_Row.valeur.Trim.Length > 0 Then
            Else
                _ErrorMsg = Loc.GetText(Asy.IdRes, "23", "22")
                Exit Do
            End If

            If p_Row.valeur.Trim = "0" Or p_Row.valeur.Trim = "1" Then
            Else
                _ErrorMsg = Loc.GetText(Asy.IdRes, "23", "22", New String() {p_Row.cle})
                Exit Do
            End If

            ' doublon 
            If p_Row.RowState = DataRowState.Added Then
                ' The lookup uses the row's current id_profil. In Add_Detail_Profil, validation
                ' runs before the new id is written to registry rows, so the lookup sees the value
                ' those rows had before.
                If _data.GetId_ByRegistre(p_Row.cle, p_Row.id_profil) Then
                    _ErrorMsg = Loc.GetText(Asy.IdRes, "23", "21", New String() {p_Row.cle})
                    Exit Do
                End If
            End If

            bln = True
            Exit Do
        Loop

        Return bln

    End Function

    ''' <summary>
    ''' Teste la clé du registre selon le type de relation
    ''' </summary>
    Public Function TestRegistreCode_Erp(ByVal p_IdTypeRelation As Integer) As Boolean
        ' Maps relation types 2 to 6 to a registry key and reads it with TestRegistre; type 1 and
        ' any unknown value give False without a lookup. Because TestRegistre returns True for a
        ' key with no row, a mapped type is granted unless its key is present with a value other
        ' than "1".
        Select Case p_IdTypeRelation
            Case 1
                TestRegistreCode_Erp = False
            Case 2
                TestRegistreCode_Erp = TestRegistre("")
            Case 3
                TestRegistreCode_Erp = TestRegistre("erp_type_compte_1")
            Case 4
                TestRegistreCode_Erp = TestRegistre("erp_type_compte_2")
            Case 5
                TestRegistreCode_Erp = TestRegistre("erp_type_compte_3")
            Case 6
                TestRegistreCode_Erp = TestRegistre("erp_type_compte_4")
            Case Else
                TestRegistreCode_Erp = False
        End Select

        Return TestRegistreCode_Erp
    End Function

    ''' <summary>
    ''' Teste la clé de suppression société selon le type de relation
    ''' </summary>
    Public Function TestRegistre_Suppression_Societe(ByVal p_IdTypeRelation As eSchemaTypeRelation) As Boolean

        ' Each listed relation type maps to its company-deletion key, which the enum overload of
        ' TestRegistre looks up by the enum member's name. Unlisted types return False.
        Select Case p_IdTypeRelation
            Case eSchemaTypeRelation.Relation
                TestRegistre_Suppression_Societe = TestRegistre(eCleProfilRegis.sup_rel)
            Case eSchemaTypeRelation.Controle
                TestRegistre_Suppression_Societe = TestRegistre(eCleProfilRegis.sup_controle)
            Case eSchemaTypeRelation.Conseil
                TestRegistre_Suppression_Societe = TestRegistre(eCleProfilRegis.sup_conseil)
            Case eSchemaTypeRelation.Export
                TestRegistre_Suppression_Societe = TestRegistre(eCleProfilRegis.sup_export)
            Case eSchemaTypeRelation.Verif
                TestRegistre_Suppression_Societe = TestRegistre(eCleProfilRegis.sup_verif)
            Case eSchemaTypeRelation.ContactIndividuFusionObligatoire
                TestRegistre_Suppression_Societe = TestRegistre(eCleProfilRegis.sup_contact_ind_fus_obl)
            Case Else
                TestRegistre_Suppression_Societe = False
        End Select

        Return TestRegistre_Suppression_Societe

    End Function

    ''' <summary>
    ''' Teste la clé de suppression contact selon le type de relation
    ''' </summary>
    Public Function TestRegistre_Suppression_Contact(ByVal p_IdTypeRelation As eSchemaTypeRelation) As Boolean

        ' Uses the same mapping as TestRegistre_Suppression_Societe, but with the contact keys
        ' ending in _ind.
        Select Case p_IdTypeRelation
            Case eSchemaTypeRelation.Relation
                TestRegistre_Suppression_Contact = TestRegistre(eCleProfilRegis.sup_rel_ind)
            Case eSchemaTypeRelation.Controle
                TestRegistre_Suppression_Contact = TestRegistre(eCleProfilRegis.sup_controle_ind)
            Case eSchemaTypeRelation.Conseil
                TestRegistre_Suppression_Contact = TestRegistre(eCleProfilRegis.sup_conseil_ind)
            Case eSchemaTypeRelation.Export
                TestRegistre_Suppression_Contact = TestRegistre(eCleProfilRegis.sup_export_ind)
            Case eSchemaTypeRelation.Verif
                TestRegistre_Suppression_Contact = TestRegistre(eCleProfilRegis.sup_verif_ind)
            Case eSchemaTypeRelation.ContactIndividuFusionObligatoire
                TestRegistre_Suppression_Contact = TestRegistre(eCleProfilRegis.sup_contact_ind_fus_obl_ind)
            Case Else
                TestRegistre_Suppression_Contact = False
        End Select


        Return TestRegistre_Suppression_Contact

    End Function

    ''' <summary>
    ''' Appends one claElement built from p_Id and p_valeur with Checked False, then sets Checked
    ''' when iCle matches eCleTypeRelation.INTEGRATION. Any exception while building or adding
    ''' returns False; the callers in this class ignore that result.
    ''' </summary>
    Private Function AddRegistreCreation(ByRef p_List As List(Of claElement), p_Id As Integer, iCle As String, Optional p_valeur As String = "") As Boolean
        Try
            Dim x_Element As claElement
            x_Element = New claElement(p_Id, p_valeur, False)

            Select Case iCle
                Case eCleTypeRelation.INTEGRATION
                    x_Element.Checked = True
            End Select
            p_List.Add(x_Element)

        Catch ex As Exception
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Retourne la liste des types de relations 
    ''' </summary>
    Public Function GetRegistreCreation() As List(Of claElement)
        Dim _List As New List(Of claElement)

        ' Entry 1 is always added. Entries 2 to 6 are added only when their creation key passes
        ' TestRegistre, which also holds when the key has no row. Each entry is passed INTEGRATION
        ' as key, so every added entry is checked. Example: with only crt_export stored as "0",
        ' the list holds ids 1, 2, 3, 5 and 6.
        AddRegistreCreation(_List, 1, eCleTypeRelation.INTEGRATION)

        If TestRegistre(eCleProfilRegis.crt_controle) Then
            AddRegistreCreation(_List, 2, eCleTypeRelation.INTEGRATION)
        End If
        If TestRegistre(eCleProfilRegis.crt_conseil) Then
            AddRegistreCreation(_List, 3, eCleTypeRelation.INTEGRATION)
        End If
        If TestRegistre(eCleProfilRegis.crt_export) Then
            AddRegistreCreation(_List, 4, eCleTypeRelation.INTEGRATION)
        End If
        If TestRegistre(eCleProfilRegis.crt_contact_ind_fus_obl) Then
            AddRegistreCreation(_List, 5, eCleTypeRelation.INTEGRATION)
        End If
        If TestRegistre(eCleProfilRegis.crt_verif) Then
            AddRegistreCreation(_List, 6, eCleTypeRelation.INTEGRATION)
        End If

        Return _List
    End Function

    ''' <summary>
    ''' Retourne la liste des types de relations 
    ''' </summary>
    Public Function GetRegistreTransformation(p_IdTypeRelation As Integer) As List(Of claElement)
        Dim _List As New List(Of claElement)

        ' Reads the cached detail dataset, so Fill_Detail_Profil must have run first. For each
        ' registry row, the outer Select picks the keys that matter for the given relation type,
        ' and the inner Select adds entries for a matching key; other keys add nothing. Entries
        ' follow registry row order, so two matching rows can add the same id twice.
        For Each _Row As dsProfil1.crmp_profil_regisRow In _dsProfil.crmp_profil_regis.Rows
            ' In each case, one branch also adds an entry forced to INTEGRATION, hence always
            ' checked, whose id equals p_IdTypeRelation. Examples: type 1 adds it at 1, type 3 at
            ' 3, and type 6 at 6.
            Select Case p_IdTypeRelation
                Case 1
                    Select Case _Row.cle
                        Case eCleTypeRelation.INTEGRATION
                            AddRegistreCreation(_List, 1, eCleTypeRelation.INTEGRATION)
                            ' The row's valeur is passed as the key argument, so this entry is
                            ' checked only when that value equals INTEGRATION.
                            AddRegistreCreation(_List, 2, _Row.valeur)
                        Case eCleTypeRelation.TRANSFORMATION_CONTROLES
                            ' Modèle à transformer en conseil
                            AddRegistreCreation(_List, 3, _Row.valeur)
                        Case eCleTypeRelation.TRANSFORMATION_EXPORT
                            ' Modèle à transformer en conseil
                            AddRegistreCreation(_List, 4, _Row.valeur)
                        Case eCleTypeRelation.TRANSFORMATION_CONSEIL_AUDIT
                            ' Modèle à transformer en conseil
                            AddRegistreCreation(_List, 5, _Row.valeur)
                        Case eCleTypeRelation.TRANSFORMATION_VERIFICATION
                            ' Modèle à transformer en verification
                            AddRegistreCreation(_List, 6, _Row.valeur)
                        Case Else
                    End Select
                Case 2
                    Select Case _Row.cle
                        Case eCleTypeRelation.CONSEIL_AUDIT
                            ' Modèle à transformer en intégration
                            AddRegistreCreation(_List, 1, _Row.valeur)
                            AddRegistreCreation(_List, 2, eCleTypeRelation.INTEGRATION)
                        Case eCleTypeRelation.TRANSFORMATION_CONTROLES
                            ' Modèle à transformer en controle
                            AddRegistreCreation(_List, 3, _Row.valeur)
                        Case eCleTypeRelation.TRANSFORMATION_VERIFICATION
                            ' Modèle à transformer en verification
                            AddRegistreCreation(_List, 4, _Row.valeur)
                        Case eCleTypeRelation.TRANSFORMATION_EXPORT
                            ' Modèle à transformer en export
                            AddRegistreCreation(_List, 5, _Row.valeur)
                        Case eCleTypeRelation.TRANSFORMATION_CONTROLES
                            ' Modèle à transformer en export
                            AddRegistreCreation(_List, 6, _Row.valeur)
                        Case Else
                    End Select
                Case 3
                    Select Case _Row.cle
                        Case eCleTypeRelation.EXPORT
                            ' Modèle à transformer en conseil
                            AddRegistreCreation(_List, 1, _Row.valeur)

                        Case eCleTypeRelation.TRANSFORMATION_INTEGRATION
                            ' Modèle à transformer en integration
                            AddRegistreCreation(_List, 2, _Row.valeur)
                            AddRegistreCreation(_List, 3, eCleTypeRelation.INTEGRATION)
                        Case eCleTypeRelation.TRANSFORMATION_CONSEIL_AUDIT
                            ' Modèle à transformer en conseil
                            AddRegistreCreation(_List, 4, _Row.valeur)

                        Case eCleTypeRelation.TRANSFORMATION_CONTROLES
                            ' Modèle à transformer en controle

                            AddRegistreCreation(_List, 5, _Row.valeur)
                        Case eCleTypeRelation.TRANSFORMATION_VERIFICATION
                            ' Modèle à transformer en verification
                            AddRegistreCreation(_List, 6, _Row.valeur)
                        Case Else
                    End Select

                    'Relation CONTRÔLES
                Case 4
                    Select Case _Row.cle
                        Case eCleTypeRelation.EXPORT
                            ' Modèle à transformer en conseil
                            AddRegistreCreation(_List, 1, _Row.valeur)
                        Case eCleTypeRelation.TRANSFORMATION_INTEGRATION
                            ' Modèle à transformer en integration
                            AddRegistreCreation(_List, 2, _Row.valeur)
                        Case eCleTypeRelation.TRANSFORMATION_CONSEIL_AUDIT
                            ' Modèle à transformer en conseil
                            AddRegistreCreation(_List, 3, _Row.valeur)
                            AddRegistreCreation(_List, 4, eCleTypeRelation.INTEGRATION)
                        Case eCleTypeRelation.TRANSFORMATION_VERIFICATION
                            ' Modèle à transformer en verification
                            AddRegistreCreation(_List, 5, _Row.valeur)
                        Case eCleTypeRelation.TRANSFORMATION_EXPORT
                            ' Modèle à transformer en verification
                            AddRegistreCreation(_List, 6, _Row.valeur)
                        Case Else
                    End Select

                Case 5
                    Select Case _Row.cle
                        Case eCleTypeRelation.EXPORT
                            ' Modèle à transformer en conseil
                            AddRegistreCreation(_List, 1, _Row.valeur)
                        Case eCleTypeRelation.TRANSFORMATION_INTEGRATION
                            ' Modèle à transformer en integration
                            AddRegistreCreation(_List, 2, _Row.valeur)
                        Case eCleTypeRelation.TRANSFORMATION_CONTROLES
                            ' Modèle à transformer en controle
                            AddRegistreCreation(_List, 3, _Row.valeur)
                        Case eCleTypeRelation.TRANSFORMATION_VERIFICATION
                            ' Modèle à transformer en verification
                            AddRegistreCreation(_List, 4, _Row.valeur)
                            AddRegistreCreation(_List, 5, eCleTypeRelation.INTEGRATION)
                        Case eCleTypeRelation.TRANSFORMATION_EXPORT
                            ' Modèle à transformer en conseil
                            AddRegistreCreation(_List, 6, _Row.valeur)
                        Case Else
                    End Select
                Case 6
                    Select Case _Row.cle
                        Case eCleTypeRelation.EXPORT
                            ' Modèle à transformer en conseil
                            AddRegistreCreation(_List, 1, _Row.valeur)
                        Case eCleTypeRelation.TRANSFORMATION_INTEGRATION
                            ' Modèle à transformer en integration
                            AddRegistreCreation(_List, 2, _Row.valeur)
                        Case eCleTypeRelation.TRANSFORMATION_CONTROLES
                            ' Modèle à transformer en verification
                            AddRegistreCreation(_List, 3, _Row.valeur)
                        Case eCleTypeRelation.TRANSFORMATION_CONSEIL_AUDIT
                            ' Modèle à transformer en verification
                            AddRegistreCreation(_List, 4, _Row.valeur)
                        Case eCleTypeRelation.TRANSFORMATION_EXPORT
                            ' Modèle à transformer en conseil
                            AddRegistreCreation(_List, 5, _Row.valeur)
                            AddRegistreCreation(_List, 6, eCleTypeRelation.INTEGRATION)
                        Case Else
                    End Select
                Case Else
            End Select
        Next

        Return _List
    End Function

    ''' <summary>
    ''' Retourne si une clé du registre est présente et valorisée a "VRAI"
    ''' </summary>
    Public Function TestRegistre(ByVal p_Id_CleProfilRegis As eCleProfilRegis) As Boolean
        ' Converts the enum member to its name and looks that name up as a key, so stored registry
        ' keys must be spelled exactly like the enum members.
        TestRegistre = TestRegistre(System.Enum.GetName(GetType(eCleProfilRegis), p_Id_CleProfilRegis))
    End Function

    ''' <summary>
    ''' Retourne si une clé du registre est présente et valorisée a "VRAI"
    ''' </summary>
    Public Function TestRegistre(ByVal p_cle As String) As Boolean
        Dim _Row As dsProfil1.crmp_profil_regisRow

        ' A blank key skips the search. For a non-blank key, the first row whose cle matches
        ' exactly decides: True when its valeur is "1", False otherwise. No matching row, or a
        ' blank key, gives True, so a missing registry entry counts the same as "1".
        If p_cle.Trim <> String.Empty Then
            For Each _Row In _dsProfil.crmp_profil_regis.Rows
                If _Row.cle <> p_cle Then
                Else
                    If _Row.valeur = "1" Then
                        Return True
                    Else
                        Return False
                    End If
                End If
            Next
        End If
        Return True
    End Function

    ''' <summary>
    ''' Retourne si un numéro de champ doit être masqué
    ''' </summary>
    Public Function Est_Champ_Visible(p_id_table As Integer, p_num_champ As Integer) As Boolean

        Dim _Rows As dsProfil1.crmp_profil_champRow()
        Dim _Filter As String

        ' Only rows with id_type_relation 0 are considered. Example: table 1 and field 12 give the
        ' filter "id_type_relation = 0 and id_table = 1 and num_champ = 12".
        _Filter = String.Format("id_type_relation = 0 and id_table = {0} and num_champ = {1}", p_id_table, p_num_champ)

        ' CurrentRows leaves out deleted rows, so a setting removed from the dataset but not yet
        ' saved no longer hides the field.
        _Rows = _dsProfil.crmp_profil_champ.Select(_Filter, "", DataViewRowState.CurrentRows)

        ' With no setting the field is visible; otherwise the first matching row's Invisible flag
        ' decides.
        If _Rows.Length <= 0 Then
            ' Par défaut en visible
            Return True
        Else
            Return Not _Rows(0).Invisible
        End If

    End Function

#End Region

End Class
