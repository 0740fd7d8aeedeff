Imports ReflexClient.Common
Imports ReflexClient.AppLayer
Imports CalreVo.Controls


''' <summary>
''' Classe "de base" pour gérer les restrictions concernant une objet "META"
''' </summary>
Public Class claWinProfilChampMeta
    Inherits claWinProfilChamp


    Private _Id_Table_Meta As eSchemaTable
    Private _AppMetaConfig As claAppMetaConfig

    ''' <summary>
    ''' Droits du profil sur les onglets "méta" de la fiche de la table p_Id_Table_Meta (société, contact,
    ''' opportunité).
    ''' </summary>
    Public Sub New(ByVal p_Bag As claBag, ByVal p_Id_Table_Meta As eSchemaTable, ByVal p_IdProfil As Integer)
        MyBase.New(p_Bag, p_IdProfil, 0, eProfilTable.meta_societe, Nothing)
        _Id_Table_Meta = p_Id_Table_Meta
        _AppMetaConfig = New claAppMetaConfig(p_Bag, p_Bag.UserInfo.Id_Env, p_Id_Table_Meta)
    End Sub


    Public Overrides Function Initialise_Restrictions() As Boolean
        If Not (Creation_Restrictions()) Then Return False

        Return True


    End Function


    ''' <summary>
    ''' Création de la liste des habilitations : 1 seule au départ, par onglet.
    ''' </summary>
    Private Function Creation_Restrictions() As Boolean

        Dim dsOnglets As New dsMetaOnglet0
        ' There is one entry per tab of the meta table. It is keyed by the tab's own id rather
        ' than a running number, so it matches the Tag read in Appliquer_Restrictions_Onglet.
        _AppMetaConfig.Fill_Liste_Onglets_ByTable(dsOnglets, _Id_Table_Meta, False)

        For Each row As dsMetaOnglet0.crmp_meta_ongletRow In dsOnglets.crmp_meta_onglet.Rows
            Dim myRow As DataRow = MyBase._dtHabilitations.NewRow
            myRow("id") = row.id_meta_onglet
            myRow("libelle") = g_Local.GetText(Asy.IdRes, "_#0760", "Onglet") & " " & row.lib_meta_onglet
            MyBase._dtHabilitations.Rows.Add(myRow)
        Next

        Return True

    End Function

    ''' <summary>
    ''' Application sur les champs "Control " d'une rubrique
    ''' </summary>
    Public Function Appliquer_Restrictions_Onglet(ByRef p_Onglet As VSCustomTabPage _
                                                  , ByVal p_Id_Type_Relation As Integer) As Boolean
        ' Tag must hold the tab id in a form CInt accepts, otherwise this throws.
        Dim id_Onglet As Integer = CInt(p_Onglet.Tag)
        Dim id_Hab As Integer = 0
        Dim ongletVisible As Boolean
        Dim ongletLectureSeule As Boolean

        'récupération de l'habilitation de l'onglet en fonction du type de relation
        'NOTA : s'il n'y a pas de type de relation, _dtHabilitation contient l'habilitation générique de l'onglet
        For Each row As DataRow In _dtChamps.Select("num_champ = " & id_Onglet.ToString, "id_type_relation ASC")
            If p_Id_Type_Relation = row("id_type_relation") Or row("id_type_relation") = 0 Then
                id_Hab = row("habilitation")
            End If
        Next

        ' A value matching no case leaves both flags False, which hides the tab.
        Select Case id_Hab
            Case eAutorisationProfilChamp.modification
                ongletVisible = True
                ongletLectureSeule = False
            Case eAutorisationProfilChamp.consultation
                ongletVisible = True
                ongletLectureSeule = True
            Case eAutorisationProfilChamp.invisible
                ongletVisible = False
                ongletLectureSeule = False
        End Select

        'on met en place les propriétés "Enabled" / Readonly" de l'onglet
        If ongletLectureSeule Then
            If Not p_Onglet.ReadOnly Then
                f_AjouteRestriction_LectureSeule(p_Onglet, id_Onglet, True)
            End If
        Else
            If p_Onglet.ReadOnly Then
                f_AjouteRestriction_LectureSeule(p_Onglet, id_Onglet, False)
            End If
        End If

        ' Returns True only when the tab's visibility actually changed.
        If p_Onglet.Visible <> ongletVisible Then
            p_Onglet.Visible = ongletVisible
            Return True
        Else
            Return False
        End If

    End Function

    Private Sub f_AjouteRestriction_LectureSeule(ByVal p_Onglet As VSCustomTabPage, ByVal p_Id_Onglet As Integer, ByVal p_flag_LectureSeule As Boolean)
        ' Every control on the tab must be a CtlSlotMetaChamp, or the loop throws an
        ' InvalidCastException.
        For Each c As CtlSlotMetaChamp In p_Onglet.Controls
            c.Set_Lecture_Seule(p_flag_LectureSeule)
        Next
        p_Onglet.ReadOnly = p_flag_LectureSeule
    End Sub

End Class
