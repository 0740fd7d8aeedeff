Partial Public Class frmCube
    Inherits System.Windows.Forms.Form

#Region "Déclarations des variables"
    'Variables globales
    ' -> Objets standards
    'Variables propres à l'écran
    ' -> Application "métier"
    ' -> Freebases
    ' -> Document
    ' Variables partagées par les "Regions"
    ' -> Catégories
    ' -> Mesures
    ' -> Contrôles
    ' -> Panels
#End Region
    Private Sub MiseAJour_Ouvrir_Ecran()
        ' When the base is consolidated, synchronisation is offered only to a user whose Id_Env is
        ' 1. Anyone else gets the information message, and none of the refresh steps below run.
        If _oBaseCliente.Type_Base_Consolidation <> eTypeBaseConsolidation.None AndAlso _oUser.Id_Env <> 1 Then
            'Message de chargement des calculs
            _WinBox.AffMsg(_oLocal.GetText(Asy.IdRes, _
                                           "_#1451", _
                                           "La synchronisation des cubes n'est disponible que depuis l'environnement consolidé.", _
                                           New String() {}), _
                           "", _
                           MessageBoxIcon.Information)
            Exit Sub
        End If

        ' The screen stays disabled until the dialog has closed and been disposed.
        Me.Enabled = False

        If _oBaseCliente.Type_Base_Consolidation <> eTypeBaseConsolidation.None Then
            Dim _frm_Update_Conso As New ReflexClient.WinForm.frmCubeConso
            _frm_Update_Conso.StartPosition = FormStartPosition.CenterScreen
            ' When Formulaire_Configurer returns False, the dialog is not shown, but it is still
            ' disposed and the refresh below still runs.
            If _frm_Update_Conso.Formulaire_Configurer(_oBag, False) Then _frm_Update_Conso.ShowDialog()
            ' A form closed after ShowDialog is hidden rather than disposed, so Dispose is called
            ' explicitly.
            _frm_Update_Conso.Dispose()
            _frm_Update_Conso = Nothing
        Else
            Dim _frm_Update_Base As New ReflexClient.WinForm.frmCubeMaj
            _frm_Update_Base.StartPosition = FormStartPosition.CenterScreen
            If _frm_Update_Base.Formulaire_Configurer(_oBag, False) Then _frm_Update_Base.ShowDialog()
            _frm_Update_Base.Dispose()
            _frm_Update_Base = Nothing
        End If

        Me.Enabled = True

        ' Runs after every dialog round trip, whatever the user did, in this order: refresh
        ' configuration parameters, rebuild the filters, then ask for a recalculation.
        _App_Cube.MiseAJour_Actualiser_Parametres_Configuration()

        Construction_Agencer_Filtres()

        Formulaire_Demande_Recalcul()
    End Sub

#Region "Oblgation d'avoir une mesure dans l'axe lorsqu'une date est présente sur un axe"
    ''' <summary>
    ''' Checks run in a fixed order and the first failure returns, so this call adds at most one
    ''' message to _Msg_Controle. Every check reads _Msg_Controle.Length, so it must hold a string,
    ''' not Nothing, before this runs. Clearing it between runs is left to the caller.
    ''' </summary>
    Private Function Coherence_Compatibilite_Categories() As Boolean
        'Oblgation d'avoir une mesure dans l'axe lorsqu'au moins 2 lignes sont présentes
        If Not Coherence_Categorie_Mesure() Then Return False

        'Date-Y:Q:M:W:D -> Date-G:Q:M:W:D
        'Date-Y -> Date-G
        'Date-Y:Q:M:W:D -> Date-Y
        'Date-M:Q -> Date-Y:Q
        'Date-M:W -> Date-M:Q:Y
        'Date-W:D -> Date-M:Q:Y
        For Each tmp_row As Common.dsCubeConfig.dtCubeCategorieRow In _tab_CatEnfant
            ' A ParentFieldName containing ";" lists alternative parents. "A;B" is split into
            ' {"A", "B"}, and any one of them satisfies the rule.
            If tmp_row.ParentFieldName.IndexOf(";") > -1 Then
                Dim tmp_tab_parent() As String = tmp_row.ParentFieldName.Split(";"c)

                If Not Coherence_Categories_ParentEnfant(tmp_tab_parent, tmp_row.FieldName) Then
                    Return False
                End If
            Else
                If Not Coherence_Categories_ParentEnfant(tmp_row.ParentFieldName, tmp_row.FieldName) Then
                    Return False
                End If
            End If
        Next

        'Exposés 16/05/13 page 31 :
        'Les doublons sont interdits la colonnes 'G' est considérée comme la duplication de la colonne 'D' 
        '.. dans le sens où elles décomposent la même plage de date

        'Date-Y:D -> Date-G:D
        If Not Coherence_Categories_Similaires(New String() {"Date-Y", "Date-G"}) Then
            Return False
        End If

        'Date-M -> Date-Y-M
        If Not Coherence_Categories_Similaires(New String() {"Date-Y"}) Then
            Return False
        End If

        'Date-M -> Date-Q-M
        If Not Coherence_Categories_Similaires(New String() {"Date-M"}) Then
            Return False
        End If

        'Date-Q:M -> Date-Y:Q:M
        If Not Coherence_Categories_Similaires(New String() {"Date-Q"}) Then
            Return False
        End If

        'Date-M:G ni Date-G:D
        If Not Coherence_Categories_Sandwich_Dates() Then
            Return False
        End If

        Return True
    End Function
    ''' <summary>
    ''' Single-parent rule: a child in slot n passes only when the parent is in slot n-1 of the same
    ''' axis. Slot 0 always fails, and a child on neither axis passes. The ElseIf chain stops at the
    ''' first slot holding the child, and column slots 1 and 2 are tested before row slots.
    ''' </summary>
    Private Function Coherence_Categories_ParentEnfant(ByVal p_code_parent As String, ByVal p_code_enfant As String) As Boolean
        Dim tmp_bool_retour As Boolean = True

        If _AxeCol.Cat(0).FieldName_NEXT = p_code_enfant OrElse
            _AxeRow.Cat(0).FieldName_NEXT = p_code_enfant Then
            'Si la catégorie enfant est en première colonne 
            ' -> Si erreur

            ' Ex : Produit1:Produit2:date
            tmp_bool_retour = False
        ElseIf _AxeCol.Cat(1).FieldName_NEXT = p_code_enfant AndAlso
            _AxeCol.Cat(0).FieldName_NEXT <> p_code_parent Then
            'Si la catégorie enfant est en deuxéme colonne 
            ' -> Si la catégorie parent n'est pas en premiére colonne

            ' Ex : Produit1:Produit2:date
            ' Produit1   client
            ' Produit2   interco
            ' date       article
            tmp_bool_retour = False

        ElseIf _AxeCol.Cat(2).FieldName_NEXT = p_code_enfant AndAlso
            _AxeCol.Cat(1).FieldName_NEXT <> p_code_parent Then
            'Si la catégorie enfant est en troisieme colonne 
            ' -> Si la catégorie parent n'est pas en deuxieme colonne 

            ' Ex : Produit1:Produit2:date
            ' Produit1   client
            ' Produit2   interco
            ' date       article
            tmp_bool_retour = False
        ElseIf _AxeRow.Cat(1).FieldName_NEXT = p_code_enfant AndAlso
            _AxeRow.Cat(0).FieldName_NEXT <> p_code_parent Then
            'Si la catégorie enfant est en deuxieme ligne 
            ' -> Si la catégorie parent n'est pas en première ligne 

            ' Ex : Produit1:Produit2
            ' Produit1
            ' Produit2
            tmp_bool_retour = False
        ElseIf _AxeRow.Cat(2).FieldName_NEXT = p_code_enfant AndAlso
            _AxeRow.Cat(1).FieldName_NEXT <> p_code_parent Then
            'Si la catégorie enfant est en troisieme ligne 
            ' -> Si la catégorie parent n'est pas en deuxieme ligne 

            ' Ex : Produit1:Produit2
            ' Produit1
            ' Produit2
            tmp_bool_retour = False
        End If

        ' "OU" is inserted only when _Msg_Controle already holds text, so the first message has no
        ' leading separator.
        If Not tmp_bool_retour Then
            If _Msg_Controle.Length > 0 Then _Msg_Controle &= vbCrLf & _oLocal.GetText(Asy.IdRes, _
                                                                                       "_#0635", _
                                                                                       "OU", _
                                                                                       New String() {}) & vbCrLf
            _Msg_Controle &= _oLocal.GetText(Asy.IdRes, _
                                                "_#0540", _
                                                "La donnée '%1' doit être placée sous la donnée '%2'", _
                                                New String() {_App_Cube.Get_Libelle_Categorie_Condense(p_code_enfant), _
                                                              _App_Cube.Get_Libelle_Categorie_Condense(p_code_parent)})
        End If

        Return tmp_bool_retour
    End Function
    ''' <summary>
    ''' This overload handles a child with alternative parents. A child in slot n of an axis passes
    ''' if any one of p_code_parent is in slot n-1 of that same axis. A child in slot 0 of either
    ''' axis always fails, and a child placed nowhere passes.
    ''' </summary>
    Private Function Coherence_Categories_ParentEnfant(ByVal p_code_parent() As String, ByVal p_code_enfant As String) As Boolean
        Dim tmp_bool_retour As Boolean = True

        If _AxeCol.Cat(0).FieldName_NEXT = p_code_enfant OrElse
            _AxeRow.Cat(0).FieldName_NEXT = p_code_enfant Then
            'Si la catégorie enfant est en première colonne 
            ' -> Si erreur

            ' Ex : Produit1:Produit2:date
            tmp_bool_retour = False
        ElseIf _AxeCol.Cat(1).FieldName_NEXT = p_code_enfant Then
            'Si la catégorie enfant est en deuxéme colonne 
            ' -> Si la catégorie parent n'est pas en premiére colonne

            ' Ex : Produit1:Produit2:date
            ' Produit1   client
            ' Produit2   interco
            ' date       article
            'Une des catégories parents doit être sur l'axe
            tmp_bool_retour = False

            For index_parent As Integer = 0 To p_code_parent.GetUpperBound(0)
                If _AxeCol.Cat(0).FieldName_NEXT = p_code_parent(index_parent) Then
                    tmp_bool_retour = True
                    Exit For
                End If
            Next
        ElseIf _AxeCol.Cat(2).FieldName_NEXT = p_code_enfant Then
            'Si la catégorie enfant est en troisieme colonne 
            ' -> Si la catégorie parent n'est pas en deuxieme colonne 

            ' Ex : Produit1:Produit2:date
            ' Produit1   client
            ' Produit2   interco
            ' date       article
            'Une des catégories parents doit être sur l'axe
            tmp_bool_retour = False

            For index_parent As Integer = 0 To p_code_parent.GetUpperBound(0)
                If _AxeCol.Cat(1).FieldName_NEXT = p_code_parent(index_parent) Then
                    tmp_bool_retour = True
                    Exit For
                End If
            Next

        ElseIf _AxeRow.Cat(1).FieldName_NEXT = p_code_enfant Then
            'Si la catégorie enfant est en deuxieme ligne 
            ' -> Si la catégorie parent n'est pas en première ligne 

            ' Ex : Produit1:Produit2
            ' Produit1
            ' Produit2
            'Une des catégories parents doit être sur l'axe
            tmp_bool_retour = False

            For index_parent As Integer = 0 To p_code_parent.GetUpperBound(0)
                If _AxeRow.Cat(0).FieldName_NEXT = p_code_parent(index_parent) Then
                    tmp_bool_retour = True
                    Exit For
                End If
            Next
        ElseIf _AxeRow.Cat(2).FieldName_NEXT = p_code_enfant Then
            'Si la catégorie enfant est en troisieme ligne 
            ' -> Si la catégorie parent n'est pas en deuxieme ligne 

            ' Ex : Produit1:Produit2
            ' Produit1
            ' Produit2
            'Une des catégories parents doit être sur l'axe
            tmp_bool_retour = False

            For index_parent As Integer = 0 To p_code_parent.GetUpperBound(0)
                If _AxeRow.Cat(1).FieldName_NEXT = p_code_parent(index_parent) Then
                    tmp_bool_retour = True
                    Exit For
                End If
            Next

        End If

        If Not tmp_bool_retour Then
            ' The label array is declared with the upper bound of p_code_parent, so it has one
            ' entry per parent. The labels are joined with "/", for example "A/B" for two parents.
            Dim l_tab_label_parent(p_code_parent.GetUpperBound(0)) As String
            For index_parent As Integer = 0 To p_code_parent.GetUpperBound(0)
                l_tab_label_parent(index_parent) = _App_Cube.Get_Libelle_Categorie_Condense(p_code_parent(index_parent))
            Next

            If _Msg_Controle.Length > 0 Then _Msg_Controle &= vbCrLf & _oLocal.GetText(Asy.IdRes, _
                                                                                       "_#0635", _
                                                                                       "OU", _
                                                                                       New String() {}) & vbCrLf
            _Msg_Controle &= _oLocal.GetText(Asy.IdRes, _
                                                "_#0541", _
                                                "La donnée '%1' doit être placée sous une des données :", _
                                                New String() {_App_Cube.Get_Libelle_Categorie_Condense(p_code_enfant)}) & vbCrLf & _
                              Join(l_tab_label_parent, "/")
        End If

        Return tmp_bool_retour
    End Function
    ''' <summary>
    ''' The rule is that p_code_parent must be in slot 0 and p_code_enfant in slot 2 of the same
    ''' axis. It fails when the child is in slot 0 or 1, or the parent is in slot 1 or 2, on either
    ''' axis. It passes when neither code is placed.
    ''' </summary>
    Private Function Coherence_Categories_Sandwich(ByVal p_code_parent As String, ByVal p_code_enfant As String) As Boolean
        Dim tmp_bool_retour As Boolean = True

        If _AxeCol.Cat(0).FieldName_NEXT = p_code_enfant OrElse
            _AxeRow.Cat(0).FieldName_NEXT = p_code_enfant Then
            'La catégorie enfant ne doit pas être en première colonne

            tmp_bool_retour = False

        ElseIf _AxeCol.Cat(1).FieldName_NEXT = p_code_enfant OrElse
            _AxeRow.Cat(1).FieldName_NEXT = p_code_enfant Then
            'La catégorie enfant ne doit pas être en deuxieme colonne

            tmp_bool_retour = False

        ElseIf _AxeCol.Cat(1).FieldName_NEXT = p_code_parent OrElse
            _AxeRow.Cat(1).FieldName_NEXT = p_code_parent Then
            'La catégorie parent ne doit pas être en deuxieme colonne

            tmp_bool_retour = False

        ElseIf _AxeCol.Cat(2).FieldName_NEXT = p_code_parent OrElse
            _AxeRow.Cat(2).FieldName_NEXT = p_code_parent Then
            'La catégorie parent ne doit pas être en troisieme colonne

            tmp_bool_retour = False

        ElseIf _AxeCol.Cat(0).FieldName_NEXT = p_code_parent AndAlso
            _AxeCol.Cat(2).FieldName_NEXT <> p_code_enfant Then
            'La catégorie parent est en première colonne 
            ' -> Si la catégorie enfant n'est pas en troisieme colonne 

            ' Ex : Produit1:Produit2:date
            ' Produit1   client
            ' Produit2   interco
            ' date       article
            tmp_bool_retour = False

        ElseIf _AxeCol.Cat(2).FieldName_NEXT = p_code_enfant AndAlso
            _AxeCol.Cat(0).FieldName_NEXT <> p_code_parent Then
            'La catégorie enfant est en dernière colonne 
            ' -> Si la catégorie parent n'est pas en première colonne 

            ' Ex : Produit1:Produit2:date
            ' Produit1   client
            ' Produit2   interco
            ' date       article
            tmp_bool_retour = False

        ElseIf _AxeRow.Cat(0).FieldName_NEXT = p_code_parent AndAlso
            _AxeRow.Cat(2).FieldName_NEXT <> p_code_enfant Then
            'La catégorie parent est en première ligne 
            ' -> Si la catégorie enfant n'est pas en troisieme ligne 

            ' Ex : Produit1:Produit2
            ' Produit1
            ' Produit2
            tmp_bool_retour = False

        ElseIf _AxeRow.Cat(2).FieldName_NEXT = p_code_enfant AndAlso
            _AxeRow.Cat(0).FieldName_NEXT <> p_code_parent Then
            'Si la catégorie enfant est en dernière ligne 
            ' -> Si la catégorie parent n'est pas en première ligne 

            ' Ex : Produit1:Produit2
            ' Produit1
            ' Produit2
            tmp_bool_retour = False

        End If

        If Not tmp_bool_retour Then
            If _Msg_Controle.Length > 0 Then _Msg_Controle &= vbCrLf & _oLocal.GetText(Asy.IdRes, _
                                                                                       "_#0635", _
                                                                                       "OU", _
                                                                                       New String() {}) & vbCrLf
            _Msg_Controle &= _oLocal.GetText(Asy.IdRes, _
                                              "_#0636", _
                                              "'%1' doit être placée au premier niveau et '%2' au dernier niveau", _
                                              New String() {_App_Cube.Get_Libelle_Categorie_Condense(p_code_parent), _
                                                            _App_Cube.Get_Libelle_Categorie_Condense(p_code_enfant)})
        End If

        Return tmp_bool_retour
    End Function
    ''' <summary>
    ''' Counts every slot on either axis whose code starts with any of the given prefixes, and more
    ''' than one match fails. Matching is by prefix, so {"Date-Y", "Date-G"} rejects a Date-Y code
    ''' in a column together with a Date-G code in a row. It also rejects two different codes that
    ''' both start with Date-Y.
    ''' </summary>
    Private Function Coherence_Categories_Similaires(ByVal p_Prefixe() As String) As Boolean
        Dim l_bool_coherence As Boolean = True
        Dim l_int_nbrCategoriePresente As Integer = 0
        Dim l_str_nomCategoriePresente As String = ""
        Dim l_str_et As String = _oLocal.GetText(Asy.IdRes, _
                                                    "_#0637", _
                                                    "et", _
                                                    New String() {})

        For index_prefixe As Integer = 0 To p_Prefixe.GetUpperBound(0)
            ' The same index walks both axes and is bounded by the column axis, so the row axis
            ' must have at least as many slots as the column axis.
            For index As Integer = 0 To _AxeCol.Cat.GetUpperBound(0)
                If _AxeCol.Cat(index).FieldName_NEXT.StartsWith(p_Prefixe(index_prefixe)) Then
                    l_int_nbrCategoriePresente += 1
                    ' Each name is appended as " et 'label'" after every earlier connector is
                    ' removed, so only the last name keeps it. With labels A and B, " et 'A'"
                    ' becomes "  'A'", then "  'A' et 'B'". Substring(2) below drops the two
                    ' leading spaces to give "'A' et 'B'". The connector is the localized text of
                    ' _#0637, whose default is "et".
                    l_str_nomCategoriePresente = l_str_nomCategoriePresente.Replace(l_str_et, "")
                    l_str_nomCategoriePresente &= " " & l_str_et & " '" & _App_Cube.Get_Libelle_Categorie_Condense(_AxeCol.Cat(index).FieldName_NEXT) & "'"
                End If
                If _AxeRow.Cat(index).FieldName_NEXT.StartsWith(p_Prefixe(index_prefixe)) Then
                    l_int_nbrCategoriePresente += 1
                    l_str_nomCategoriePresente = l_str_nomCategoriePresente.Replace(l_str_et, "")
                    l_str_nomCategoriePresente &= " " & l_str_et & " '" & _App_Cube.Get_Libelle_Categorie_Condense(_AxeRow.Cat(index).FieldName_NEXT) & "'"
                End If
            Next
        Next

        If l_int_nbrCategoriePresente > 1 Then l_bool_coherence = False

        If Not l_bool_coherence Then
            If _Msg_Controle.Length > 0 Then _Msg_Controle &= vbCrLf & _oLocal.GetText(Asy.IdRes, _
                                                                                       "_#0635", _
                                                                                       "OU", _
                                                                                       New String() {}) & vbCrLf


            ' Substring(2) relies on at least two names having been found, which the count above
            ' guarantees whenever this branch runs.
            _Msg_Controle &= _oLocal.GetText(Asy.IdRes, _
                                                "_#0638", _
                                                "%1 ne peuvent pas être placées en même temps sur les axes.", _
                                                New String() {l_str_nomCategoriePresente.Substring(2)})
        End If

        Return l_bool_coherence
    End Function
    ''' <summary>
    ''' Passes unless p_code sits in slot 1 or 2 with a non-empty slot before it on the same axis,
    ''' so p_code must be the first filled slot of its axis. An empty slot has a zero-length
    ''' FieldName_NEXT.
    ''' </summary>
    Private Function Coherence_Categorie_PremierNiveau(ByVal p_code As String) As Boolean
        Dim tmp_bool_retour As Boolean = True

        If _AxeCol.Cat(2).FieldName_NEXT = p_code AndAlso
            (_AxeCol.Cat(1).FieldName_NEXT.Length > 0 OrElse
            _AxeCol.Cat(0).FieldName_NEXT.Length > 0) Then
            tmp_bool_retour = False
        Else
            If _AxeCol.Cat(1).FieldName_NEXT = p_code AndAlso
                _AxeCol.Cat(0).FieldName_NEXT.Length > 0 Then
                tmp_bool_retour = False
            Else
                If _AxeRow.Cat(2).FieldName_NEXT = p_code AndAlso
                    (_AxeRow.Cat(1).FieldName_NEXT.Length > 0 OrElse
                    _AxeRow.Cat(0).FieldName_NEXT.Length > 0) Then
                    tmp_bool_retour = False
                Else
                    If _AxeRow.Cat(1).FieldName_NEXT = p_code AndAlso
                        _AxeRow.Cat(0).FieldName_NEXT.Length > 0 Then
                        tmp_bool_retour = False
                    End If
                End If
            End If
        End If


        If Not tmp_bool_retour Then
            If _Msg_Controle.Length > 0 Then _Msg_Controle &= vbCrLf & _oLocal.GetText(Asy.IdRes, _
                                                                                       "_#0635", _
                                                                                       "OU", _
                                                                                       New String() {}) & vbCrLf

            _Msg_Controle &= _oLocal.GetText(Asy.IdRes, _
                                              "_#0639", _
                                              "La donnée '%1' doit être placée en premier", _
                                              New String() {_App_Cube.Get_Libelle_Categorie_Condense(p_code)})
        End If


        Return tmp_bool_retour
    End Function
    ''' <summary>
    ''' Mirror of the first-level check: p_code must be the last filled slot of its axis. A code
    ''' placed nowhere passes.
    ''' </summary>
    Private Function Coherence_Categorie_DernierNiveau(ByVal p_code As String) As Boolean
        Dim tmp_bool_retour As Boolean = True

        If _AxeCol.Cat(0).FieldName_NEXT = p_code AndAlso
            (_AxeCol.Cat(1).FieldName_NEXT.Length > 0 OrElse
            _AxeCol.Cat(2).FieldName_NEXT.Length > 0) Then
            tmp_bool_retour = False
        Else
            If _AxeCol.Cat(1).FieldName_NEXT = p_code AndAlso
                _AxeCol.Cat(2).FieldName_NEXT.Length > 0 Then
                tmp_bool_retour = False
            Else
                If _AxeRow.Cat(0).FieldName_NEXT = p_code AndAlso
                    (_AxeRow.Cat(1).FieldName_NEXT.Length > 0 OrElse
                    _AxeRow.Cat(2).FieldName_NEXT.Length > 0) Then
                    tmp_bool_retour = False
                Else
                    If _AxeRow.Cat(1).FieldName_NEXT = p_code AndAlso
                        _AxeRow.Cat(2).FieldName_NEXT.Length > 0 Then
                        tmp_bool_retour = False
                    End If
                End If
            End If
        End If


        If Not tmp_bool_retour Then
            If _Msg_Controle.Length > 0 Then _Msg_Controle &= vbCrLf & _oLocal.GetText(Asy.IdRes, _
                                                                                       "_#0635", _
                                                                                       "OU", _
                                                                                       New String() {}) & vbCrLf

            _Msg_Controle &= _oLocal.GetText(Asy.IdRes, _
                                              "_#0542", _
                                              "La donnée '%1' doit être placée en dernier", _
                                              New String() {_App_Cube.Get_Libelle_Categorie_Condense(p_code)})
        End If


        Return tmp_bool_retour
    End Function
    ''' <summary>
    ''' Passes when p_code_test is on one axis and at least one of p_code_croise is on the other.
    ''' The row axis is checked first. If p_code_test is on neither axis, the result stays False and
    ''' the message is still added.
    ''' </summary>
    Private Function Coherence_Categories_Croisees(ByVal p_code_croise As String(), ByVal p_code_test As String) As Boolean
        Dim l_bool_temp As Boolean = False

        If _AxeRow.Cat(0).FieldName_NEXT = p_code_test OrElse _
            _AxeRow.Cat(1).FieldName_NEXT = p_code_test OrElse _
            _AxeRow.Cat(2).FieldName_NEXT = p_code_test Then

            For index_croise As Integer = 0 To p_code_croise.GetUpperBound(0)
                If _AxeCol.Cat(0).FieldName_NEXT = p_code_croise(index_croise) OrElse _
                    _AxeCol.Cat(1).FieldName_NEXT = p_code_croise(index_croise) OrElse _
                    _AxeCol.Cat(2).FieldName_NEXT = p_code_croise(index_croise) Then
                    l_bool_temp = True
                    Exit For
                End If
            Next
        ElseIf _AxeCol.Cat(0).FieldName_NEXT = p_code_test OrElse _
            _AxeCol.Cat(1).FieldName_NEXT = p_code_test OrElse _
            _AxeCol.Cat(2).FieldName_NEXT = p_code_test Then

            For index_croise As Integer = 0 To p_code_croise.GetUpperBound(0)
                If _AxeRow.Cat(0).FieldName_NEXT = p_code_croise(index_croise) OrElse _
                    _AxeRow.Cat(1).FieldName_NEXT = p_code_croise(index_croise) OrElse _
                    _AxeRow.Cat(2).FieldName_NEXT = p_code_croise(index_croise) Then
                    l_bool_temp = True
                    Exit For
                End If
            Next
        End If

        If Not l_bool_temp Then
            Dim l_tab_label_croise(p_code_croise.GetUpperBound(0)) As String
            For index_croise As Integer = 0 To p_code_croise.GetUpperBound(0)
                l_tab_label_croise(index_croise) = _App_Cube.Get_Libelle_Categorie_Condense(p_code_croise(index_croise))
            Next

            If _Msg_Controle.Length > 0 Then _Msg_Controle &= vbCrLf & _oLocal.GetText(Asy.IdRes, _
                                                                                       "_#0635", _
                                                                                       "OU", _
                                                                                       New String() {}) & vbCrLf

            _Msg_Controle &= _oLocal.GetText(Asy.IdRes, _
                                             "_#0543", _
                                             "La donnée '%1' doit être placée sur l'axe opposé à une des données :", _
                                             New String() {_App_Cube.Get_Libelle_Categorie_Condense(p_code_test)}) & vbCrLf & _
                              Join(l_tab_label_croise, "/")
        End If

        Return l_bool_temp
    End Function
    Private Function Coherence_Categorie_Mesure() As Boolean
        'Oblgation d'avoir une mesure dans l'axe lorsqu'une date est présente sur un axe
        Dim l_bool_coherence As Boolean = True

        'Test : quand une date est sur l'axe, il faut obligatoirement qu'il y ait une mesure sur un des 2 axes
        If _AxeCol.Contains_MeasureField_NEXT() OrElse _AxeRow.Contains_MeasureField_NEXT() Then
            ' An axis holding the measure field needs at least one selected measure in
            ' _dt_MesureSelect.
            If _dt_MesureSelect.Count = 0 Then Return False
        End If

        ' When "measure" sits in an outer slot of an axis, the two remaining slots are checked as
        ' a date pair. Q followed by W, D or C fails. M followed by W or C fails, and M followed
        ' by D fails only when days are numbered in the year. W followed by C fails, and W followed by
        ' D fails when Numerotation_Jours is below Jour_de_la_Semaine. That last test depends on the
        ' declared order of eNumerotationJour, so reordering the enum changes which layouts are
        ' accepted.
        If _AxeCol.Cat(0).FieldName_NEXT = "measure" Then
            If _AxeCol.Cat(1).FieldName_NEXT.StartsWith("Date-Q") Then
                'Si la 3°niveau est une date 'W' ou 'D' ou 'C'
                If _AxeCol.Cat(2).FieldName_NEXT.StartsWith("Date-W") OrElse
                    _AxeCol.Cat(2).FieldName_NEXT.StartsWith("Date-D") OrElse
                    _AxeCol.Cat(2).FieldName_NEXT.StartsWith("Date-C") Then
                    l_bool_coherence = False
                End If
            ElseIf _AxeCol.Cat(1).FieldName_NEXT.StartsWith("Date-M") Then
                '2°niveau est une date 'M' (mois)
                If _AxeCol.Cat(2).FieldName_NEXT.StartsWith("Date-W") OrElse
                    (_AxeCol.Cat(2).FieldName_NEXT.StartsWith("Date-D") AndAlso _WinCube.Doc.ConfigTableau.Numerotation_Jours = eNumerotationJour.Jour_de_lAnnee) OrElse
                    _AxeCol.Cat(2).FieldName_NEXT.StartsWith("Date-C") Then
                    l_bool_coherence = False
                End If
            ElseIf _AxeCol.Cat(1).FieldName_NEXT.StartsWith("Date-W") Then
                '2°niveau est une date 'W' (semaine)
                If (_AxeCol.Cat(2).FieldName_NEXT.StartsWith("Date-D") AndAlso _WinCube.Doc.ConfigTableau.Numerotation_Jours < eNumerotationJour.Jour_de_la_Semaine) OrElse
                    _AxeCol.Cat(2).FieldName_NEXT.StartsWith("Date-C") Then
                    l_bool_coherence = False
                End If
            End If
        End If
        ' Every later block is gated on l_bool_coherence, so checking stops at the first axis
        ' found incompatible. With "measure" in slot 2, the pair examined is slots 0 and 1.
        ' "measure" in slot 1 is never checked here.
        If l_bool_coherence AndAlso _AxeCol.Cat(2).FieldName_NEXT = "measure" Then
            If _AxeCol.Cat(0).FieldName_NEXT.StartsWith("Date-Q") Then
                'Si la 2°niveau est une date 'W' ou 'D' ou 'C'
                If _AxeCol.Cat(1).FieldName_NEXT.StartsWith("Date-W") OrElse
                    _AxeCol.Cat(1).FieldName_NEXT.StartsWith("Date-D") OrElse
                    _AxeCol.Cat(1).FieldName_NEXT.StartsWith("Date-C") Then
                    l_bool_coherence = False
                End If
            ElseIf _AxeCol.Cat(0).FieldName_NEXT.StartsWith("Date-M") Then
                '2°niveau est une date 'M' (mois)
                If _AxeCol.Cat(1).FieldName_NEXT.StartsWith("Date-W") OrElse
                    (_AxeCol.Cat(1).FieldName_NEXT.StartsWith("Date-D") AndAlso _WinCube.Doc.ConfigTableau.Numerotation_Jours = eNumerotationJour.Jour_de_lAnnee) OrElse
                    _AxeCol.Cat(1).FieldName_NEXT.StartsWith("Date-C") Then
                    l_bool_coherence = False
                End If
            ElseIf _AxeCol.Cat(0).FieldName_NEXT.StartsWith("Date-W") Then
                '2°niveau est une date 'W' (semaine)
                If (_AxeCol.Cat(1).FieldName_NEXT.StartsWith("Date-D") AndAlso _WinCube.Doc.ConfigTableau.Numerotation_Jours < eNumerotationJour.Jour_de_la_Semaine) OrElse
                    _AxeCol.Cat(1).FieldName_NEXT.StartsWith("Date-C") Then
                    l_bool_coherence = False
                End If
            End If
        End If

        If l_bool_coherence AndAlso _AxeRow.Cat(0).FieldName_NEXT = "measure" Then
            If _AxeRow.Cat(1).FieldName_NEXT.StartsWith("Date-Q") Then
                'Si la 3°niveau est une date 'W' ou 'D' ou 'C'
                If _AxeRow.Cat(2).FieldName_NEXT.StartsWith("Date-W") OrElse
                    _AxeRow.Cat(2).FieldName_NEXT.StartsWith("Date-D") OrElse
                    _AxeRow.Cat(2).FieldName_NEXT.StartsWith("Date-C") Then
                    l_bool_coherence = False
                End If
            ElseIf _AxeRow.Cat(1).FieldName_NEXT.StartsWith("Date-M") Then
                '2°niveau est une date 'M' (mois)
                If _AxeRow.Cat(2).FieldName_NEXT.StartsWith("Date-W") OrElse
                    (_AxeRow.Cat(2).FieldName_NEXT.StartsWith("Date-D") AndAlso _WinCube.Doc.ConfigTableau.Numerotation_Jours = eNumerotationJour.Jour_de_lAnnee) OrElse
                    _AxeRow.Cat(2).FieldName_NEXT.StartsWith("Date-C") Then
                    l_bool_coherence = False
                End If
            ElseIf _AxeRow.Cat(1).FieldName_NEXT.StartsWith("Date-W") Then
                '2°niveau est une date 'W' (semaine)
                If (_AxeRow.Cat(2).FieldName_NEXT.StartsWith("Date-D") AndAlso _WinCube.Doc.ConfigTableau.Numerotation_Jours < eNumerotationJour.Jour_de_la_Semaine) OrElse
                    _AxeRow.Cat(2).FieldName_NEXT.StartsWith("Date-C") Then
                    l_bool_coherence = False
                End If
            End If
        End If
        If l_bool_coherence AndAlso _AxeRow.Cat(2).FieldName_NEXT = "measure" Then
            If _AxeRow.Cat(0).FieldName_NEXT.StartsWith("Date-Q") Then
                'Si la 2°niveau est une date 'W' ou 'D' ou 'C'
                If _AxeRow.Cat(1).FieldName_NEXT.StartsWith("Date-W") OrElse
                    _AxeRow.Cat(1).FieldName_NEXT.StartsWith("Date-D") OrElse
                    _AxeRow.Cat(1).FieldName_NEXT.StartsWith("Date-C") Then
                    l_bool_coherence = False
                End If
            ElseIf _AxeRow.Cat(0).FieldName_NEXT.StartsWith("Date-M") Then
                '2°niveau est une date 'M' (mois)
                If _AxeRow.Cat(1).FieldName_NEXT.StartsWith("Date-W") OrElse
                    (_AxeRow.Cat(1).FieldName_NEXT.StartsWith("Date-D") AndAlso _WinCube.Doc.ConfigTableau.Numerotation_Jours = eNumerotationJour.Jour_de_lAnnee) OrElse
                    _AxeRow.Cat(1).FieldName_NEXT.StartsWith("Date-C") Then
                    l_bool_coherence = False
                End If
            ElseIf _AxeRow.Cat(0).FieldName_NEXT.StartsWith("Date-W") Then
                '2°niveau est une date 'W' (semaine)
                If (_AxeRow.Cat(1).FieldName_NEXT.StartsWith("Date-D") AndAlso _WinCube.Doc.ConfigTableau.Numerotation_Jours < eNumerotationJour.Jour_de_la_Semaine) OrElse
                    _AxeRow.Cat(1).FieldName_NEXT.StartsWith("Date-C") Then
                    l_bool_coherence = False
                End If
            End If
        End If

        If Not l_bool_coherence Then
            If _Msg_Controle.Length > 0 Then _Msg_Controle &= vbCrLf & _oLocal.GetText(Asy.IdRes, _
                                                                                       "_#0635", _
                                                                                       "OU", _
                                                                                       New String() {}) & vbCrLf

            _Msg_Controle &= _oLocal.GetText(Asy.IdRes, _
                                            "_#0836", _
                                            "la donnée 'mesures' est incompatible avec ces 2 données de type 'date'.", _
                                             New String() {})
        End If


        Return l_bool_coherence
    End Function
    ''' <summary>
    ''' Fails when slots 0 and 2 of one axis both hold a date code and slot 1 does not. An empty
    ''' slot 1 counts as a non-date, so two dates separated by an empty slot also fail. The column
    ''' axis is checked first, and only one message is added even if both axes fail.
    ''' </summary>
    Private Function Coherence_Categories_Sandwich_Dates() As Boolean
        Dim tmp_bool_retour As Boolean = True

        If _AxeCol.Cat(0).FieldName_NEXT.StartsWith("Date-") AndAlso
            _AxeCol.Cat(2).FieldName_NEXT.StartsWith("Date-") AndAlso
            Not _AxeCol.Cat(1).FieldName_NEXT.StartsWith("Date-") Then
            tmp_bool_retour = False
        ElseIf _AxeRow.Cat(0).FieldName_NEXT.StartsWith("Date-") AndAlso
            _AxeRow.Cat(2).FieldName_NEXT.StartsWith("Date-") AndAlso
            Not _AxeRow.Cat(1).FieldName_NEXT.StartsWith("Date-") Then
            tmp_bool_retour = False
        End If

        If Not tmp_bool_retour Then
            If _Msg_Controle.Length > 0 Then _Msg_Controle &= vbCrLf & _oLocal.GetText(Asy.IdRes, _
                                                                                       "_#0635", _
                                                                                       "OU", _
                                                                                       New String() {}) & vbCrLf

            _Msg_Controle &= _oLocal.GetText(Asy.IdRes, _
                                            "_#0837", _
                                            "2 données de type 'date' ne peuvent pas encadrer une donnée qui n'est pas de type 'date'", _
                                            New String() {})
        End If

        Return tmp_bool_retour
    End Function

#End Region

#Region "Comportement Drag/Drop"

    ''' <summary>
    ''' Dropping a category back on the panel that already holds it is refused without a status
    ''' message. p_categorie must be a primary-key value of _dt_CatRef, because Find returns Nothing
    ''' otherwise and reading RowAxis then throws. A successful check clears the status text.
    ''' </summary>
    Private Function Construction_AutoriserDeplacement_VersLigne(ByVal p_categorie As String, ByVal p_Panel As CtlPanelCategorieCube) As Boolean
        Dim tmp_bool_autorisedeplacement As Boolean

        If p_Panel.FieldName = p_categorie Then
            tmp_bool_autorisedeplacement = False
        ElseIf Not (CType(_dt_CatRef.Rows.Find(p_categorie), Common.dsCubeConfig.dtCubeCategorieRow)).RowAxis Then
            bar_Status_Msg.Text = _oLocal.GetText(Asy.IdRes, _
                                       "_#0573", _
                                       "Cette donnée n'est pas disponible en ligne", _
                                       New String() {})
            tmp_bool_autorisedeplacement = False
        Else
            bar_Status_Msg.Text = ""
            tmp_bool_autorisedeplacement = True
        End If

        Return tmp_bool_autorisedeplacement
    End Function
    ''' <summary>
    ''' Same rules as the row version, checked against ColumnAxis instead.
    ''' </summary>
    Private Function Construction_AutoriserDeplacement_VersColonne(ByVal p_categorie As String, ByVal p_Panel As CtlPanelCategorieCube) As Boolean
        Dim tmp_bool_autorisedeplacement As Boolean

        If p_Panel.FieldName = p_categorie Then
            tmp_bool_autorisedeplacement = False
        ElseIf Not (CType(_dt_CatRef.Rows.Find(p_categorie), Common.dsCubeConfig.dtCubeCategorieRow)).ColumnAxis Then
            bar_Status_Msg.Text = _oLocal.GetText(Asy.IdRes, _
                                       "_#0574", _
                                       "Cette donnée n'est pas disponible en colonne", _
                                       New String() {})
            tmp_bool_autorisedeplacement = False
        Else
            bar_Status_Msg.Text = ""
            tmp_bool_autorisedeplacement = True
        End If

        Return tmp_bool_autorisedeplacement
    End Function

    ''' <summary>
    ''' p_categorie must exist in _dt_CatDispo, because Find returns Nothing otherwise and Delete
    ''' then throws. The row is removed from the available list before it is added to the axis.
    ''' </summary>
    Public Sub Construction_Restaurer_DispoVersAxe(ByVal p_categorie As String, ByVal p_panel As CtlPanelCategorieCube)
        'Déplacer la catégorie de la zone "disponible" à [p_panel]

        _dt_CatDispo.Rows.Find(p_categorie).Delete()
        ' Delete alone can leave the row in the table with RowState Deleted, and reading its
        ' fields would then throw. AcceptChanges removes it, and also commits any other pending
        ' changes in _dt_CatDispo.
        _dt_CatDispo.AcceptChanges()

        Construction_Ajouter_Categorie_Axe(p_categorie, p_panel)
    End Sub
#End Region


End Class
