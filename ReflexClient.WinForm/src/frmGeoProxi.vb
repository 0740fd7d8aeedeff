Imports ReflexClient.Common
Imports ReflexClient.AppLayer
Imports CalreVo.Kernel

''' <summary>
''' Proximité géographique d'une fiche société ou établissement : la liste des établissements
''' (avec leur société) du même département, de la même région ou du même secteur géographique.
''' Une seule fenêtre à la fois (DefInstance) ; la fiche appelante lui donne le contexte
''' géographique (_App_Geo, _id_societe, _id_etablissement) puis appelle Formulaire_Configurer
''' avec le champ de proximité.
''' </summary>
Public Class frmGeoProxi
    Inherits System.Windows.Forms.Form

    Private Shared s_DefInstance As frmGeoProxi

    Private _oBag As claBag
    Private _oLocal As ClaLocalisation
    Private _oUser As claWinUser
    Private _oBaseCliente As ClaAppLayer
    Private _App_Etablis As claAppEtablis
    Private ReadOnly ds_ListeEtablis As New dsEtablissement1

    ' Contexte donné par la fiche appelante
    Public _App_Geo As claAppGeo
    Public _id_societe As Integer
    Public _id_etablissement As Integer
    Public ds_ListeSociete As dsSociete1
    Public ds_ListeContact As dsContact1

    Private ReadOnly lbl_Titre As Label
    Private ReadOnly gri_Liste As DataGridView

    Public Shared ReadOnly Property DefInstance() As frmGeoProxi
        Get
            If s_DefInstance Is Nothing OrElse s_DefInstance.IsDisposed Then Return Nothing
            Return s_DefInstance
        End Get
    End Property

    Public Sub New()
        lbl_Titre = New Label With {.Dock = DockStyle.Top, .Height = 28, .TextAlign = ContentAlignment.MiddleLeft, .Font = New Font(Me.Font, FontStyle.Bold)}
        gri_Liste = New DataGridView With {.Dock = DockStyle.Fill, .ReadOnly = True, .AllowUserToAddRows = False, .AllowUserToDeleteRows = False,
                                            .SelectionMode = DataGridViewSelectionMode.FullRowSelect, .AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.AllCells}
        Me.Controls.Add(gri_Liste)
        Me.Controls.Add(lbl_Titre)
        Me.ClientSize = New Size(640, 420)
        Me.StartPosition = FormStartPosition.CenterScreen
    End Sub

    Public Sub Formulaire_Initialiser(ByVal p_Bag As claBag, ByVal p_oUser As claWinUser, ByVal p_oBaseCliente As ClaAppLayer)
        _oBag = p_Bag
        _oLocal = _oBag.Local
        _oUser = p_oUser
        _oBaseCliente = p_oBaseCliente
        _App_Etablis = New claAppEtablis(_oBag)
        Me.Text = _oLocal.GetText(Asy.IdRes, "frmGeoProxi_Titre", "Proximité géographique")
        s_DefInstance = Me
    End Sub

    ''' <summary>
    ''' Charge les établissements proches selon p_proximite : "code_departem_fr" (département),
    ''' "code_region_fr" (région) ou "id_sect_geo" (secteur géographique) de _App_Geo. Faux quand
    ''' la fiche n'a pas de valeur pour ce critère ou que la lecture échoue.
    ''' </summary>
    Public Function Formulaire_Configurer(ByVal p_proximite As String) As Boolean
        Dim l_Valeur As String
        Dim l_Libelle As String

        Select Case p_proximite
            Case "code_departem_fr"
                l_Valeur = SqlTools.PrepareString(_App_Geo.Cod_departem_fr, True)
                l_Libelle = _App_Geo.Lib_departem_fr
                If String.IsNullOrEmpty(_App_Geo.Cod_departem_fr) Then Return False
            Case "code_region_fr"
                l_Valeur = SqlTools.PrepareString(_App_Geo.Cod_region_fr, True)
                l_Libelle = _App_Geo.Lib_region_fr
                If String.IsNullOrEmpty(_App_Geo.Cod_region_fr) Then Return False
            Case "id_sect_geo"
                If _App_Geo.Id_Sect_Geo <= 0 Then Return False
                l_Valeur = CStr(_App_Geo.Id_Sect_Geo)
                l_Libelle = _App_Geo.Lib_Sect_geo
            Case Else
                Return False
        End Select

        Try
            _App_Etablis.Fill_Liste_Etablis_avec_Societe(ds_ListeEtablis, p_proximite & " = " & l_Valeur)
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, Me.Text)
            Return False
        End Try

        lbl_Titre.Text = l_Libelle & " : " & _oLocal.GetText(Asy.IdRes, "frmGeoProxi_Nombre", "%1 établissement(s)", ds_ListeEtablis.crmd_etablissement.Rows.Count)
        gri_Liste.DataSource = ds_ListeEtablis.crmd_etablissement
        For Each ligne As DataGridViewRow In gri_Liste.Rows
            Dim dr As DataRowView = TryCast(ligne.DataBoundItem, DataRowView)
            If dr IsNot Nothing AndAlso CInt(dr("id_etablissement")) = _id_etablissement Then ligne.DefaultCellStyle.BackColor = Color.LightYellow
        Next
        Return True
    End Function

    Private Sub frmGeoProxi_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs) Handles Me.FormClosed
        If s_DefInstance Is Me Then s_DefInstance = Nothing
    End Sub

End Class
