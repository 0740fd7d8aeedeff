' Runs a modal dialog that changes a company's relation type and, where the user's profile allows
' it, its ERP company code. The caller builds the form, calls Formulaire_Configurer with the
' company row, and shows it. Afterwards it reads Type_Relation_Final, Code_ERP and
' MAJ_Code_ERP_Autorisee according to DialogResult. Changing the combo re-runs Formulaire_Agencer,
' which decides whether the code box is editable and whether updating the code is allowed. Valider
' checks the code and Annuler cancels; both hide the form rather than close it, so the caller can
' still read the properties.
Imports ReflexClient.Common

Public Class frmDialogTypeRelation

    Private _oBag As claBag
    Private _oLocal As CalreVo.Kernel.ClaLocalisation
    Private _oUser As claWinUser
    Public _oProfil As AppLayer.claAppProfil
    ''' <summary>
    ''' Holds the type loaded from the row; _intType_Relation_Final starts equal to it and only
    ''' diverges through the combo handler.
    ''' </summary>
    Private _intType_Relation_Origine As Integer
    Private _intType_Relation_Final As Integer
    Private _rowSociete As dsSociete0.crmd_societeRow
    Private _strCode_ERP As String
    Private _blnMAJ_Code_ERP_Autorisee As Boolean
    ''' <summary>
    ''' Set once per configuration by f_Controler_Code_ERP_Synchronise, and read by both
    ''' Formulaire_Agencer and the validation rules.
    ''' </summary>
    Private _blnCodeERP_en_Attente_Synchronisation As Boolean
    Private _App_Societe As AppLayer.claAppSociete
    ''' <summary>
    ''' Stays False until Formulaire_Configurer ends, so the selection changes made while binding
    ''' and preselecting do not overwrite the final type.
    ''' </summary>
    Private _FormulaireCharge As Boolean = False


    ''' <summary>
    ''' The table must expose "id" and "libelle" columns; the getter always returns Nothing, so the
    ''' bound table cannot be read back.
    ''' </summary>
    Public Property dtTypeRelation() As DataTable
        Set(ByVal value As DataTable)
            cbo_Type_Relation.DataSource = value
            cbo_Type_Relation.ValueMember = "id"
            cbo_Type_Relation.DisplayMember = "libelle"
            cbo_Type_Relation.SelectedIndex = -1
        End Set
        Get
            Return Nothing
        End Get
    End Property

    ReadOnly Property Type_Relation_Origine() As Integer
        Get
            Return _intType_Relation_Origine
        End Get
    End Property
    ReadOnly Property Type_Relation_Final() As Integer
        Get
            Return _intType_Relation_Final
        End Get
    End Property
    ReadOnly Property Code_ERP() As String
        Get
            Return _strCode_ERP
        End Get
    End Property
    ReadOnly Property MAJ_Code_ERP_Autorisee() As Boolean
        Get
            Return _blnMAJ_Code_ERP_Autorisee
        End Get
    End Property

    Public Property App_Societe() As AppLayer.claAppSociete
        Get
            Return _App_Societe
        End Get
        Set(ByVal value As AppLayer.claAppSociete)
            _App_Societe = value
        End Set
    End Property

    Public Sub New()

        ' Cet appel est requis par le concepteur.
        InitializeComponent()
        ' Leaves the values at -1 and empty, which the read-only properties return if
        ' Formulaire_Configurer is never called.
        Formulaire_Initialiser()
    End Sub

    Private Sub Formulaire_Initialiser()
        _rowSociete = Nothing
        _intType_Relation_Origine = -1
        _intType_Relation_Final = -1
        _strCode_ERP = ""
        cbo_Type_Relation.DataSource = Nothing
        _blnMAJ_Code_ERP_Autorisee = False
    End Sub

    ' Pour gérer les raccourcis
    Protected Overrides Sub OnKeyDown(ByVal e As System.Windows.Forms.KeyEventArgs)
        If e.KeyCode = Keys.Escape Then
            Me.DialogResult = Windows.Forms.DialogResult.Cancel
            ' Escape behaves like the Annuler button: the result is Cancel and the form is only
            ' hidden.
            Me.Hide()
        End If
    End Sub


    ''' <summary>
    ''' The order matters. The sync state must be known before Formulaire_Agencer reads it, and the
    ''' combo must hold the original type before the layout is computed. p_RowSociete is only read
    ''' here, never assigned.
    ''' </summary>
    Public Sub Formulaire_Configurer(ByVal p_Bag As claBag, ByVal p_User As claWinUser, ByVal p_Profil As AppLayer.claAppProfil, ByRef p_RowSociete As dsSociete0.crmd_societeRow)

        _oBag = p_Bag
        _oLocal = _oBag.Local
        _oUser = p_User
        _oProfil = p_Profil
        _rowSociete = p_RowSociete
        Formulaire_Localiser()
        f_Controler_Code_ERP_Synchronise()
        _intType_Relation_Origine = p_RowSociete.id_type_relation
        _intType_Relation_Final = _intType_Relation_Origine
        _strCode_ERP = p_RowSociete.cod_societe_erp
        cbo_Type_Relation.SelectedValue = _intType_Relation_Origine
        txt_Code_ERP.BoxText = _strCode_ERP
        Formulaire_Agencer()
        _FormulaireCharge = True

    End Sub

    Private Sub Formulaire_Localiser()

        Me.Text = _oLocal.GetText(Asy.IdRes, "_#0269", "Changement de type de relation")

        btn_Annuler.Text = _oLocal.GetText(Asy.IdRes, "_#0426", "Annuler")
        btn_Valider.Text = _oLocal.GetText(Asy.IdRes, "_#1103", "Valider")
        txt_Code_ERP.LabelText = _oLocal.GetText(Asy.IdRes, "_#1141", "Code société ERP")
        cbo_Type_Relation.LabelText = _oLocal.GetText(Asy.IdRes, "_#1142", "Type de relation")

    End Sub

    ''' <summary>
    ''' Example: for an existing company with code "AB12", not pending sync and a permitted type,
    ''' the box is read-only but MAJ_Code_ERP_Autorisee is True. For a new company, which always
    ''' counts as pending, the same type leaves the box editable.
    ''' </summary>
    Private Sub Formulaire_Agencer()

        If cbo_Type_Relation.SelectedIndex = -1 Then
            Me.txt_Code_ERP.ReadOnly = True
            _blnMAJ_Code_ERP_Autorisee = False
        Else
            If _oBag.UserInfo.Id_Profil <> 0 AndAlso _oProfil.TestRegistreCode_Erp(cbo_Type_Relation.SelectedValue) Then

                If _strCode_ERP.Trim.Length > 0 AndAlso Not _blnCodeERP_en_Attente_Synchronisation Then
                    txt_Code_ERP.ReadOnly = True
                Else
                    txt_Code_ERP.ReadOnly = False
                End If
                txt_Code_ERP.Visible = True
                _blnMAJ_Code_ERP_Autorisee = True
            Else
                If Not _blnCodeERP_en_Attente_Synchronisation Then
                    Me.txt_Code_ERP.BoxText = _strCode_ERP
                Else
                    ' For a pending company whose new type is 1, the typed code is blanked. In
                    ' every other pending case the box keeps its current text.
                    If _intType_Relation_Final = 1 Then Me.txt_Code_ERP.BoxText = String.Empty
                End If
                txt_Code_ERP.ReadOnly = True
                _blnMAJ_Code_ERP_Autorisee = False
            End If
        End If
    End Sub


    ''' <summary>
    ''' Each failed check shows a warning and exits without setting DialogResult, so the dialog
    ''' stays open for correction.
    ''' </summary>
    Private Sub Formulaire_Saisie_Valider()

        'type relation, il faut qu'il y ait un code ERP saisi
        If _oBag.UserInfo.Id_Profil <> 0 AndAlso _oProfil.TestRegistreCode_Erp(cbo_Type_Relation.SelectedValue) Then
            Dim strCaption As String
            'Code ERP obligatoire
            If txt_Code_ERP.BoxText.Trim.Length = 0 Then
                strCaption = _oLocal.GetText(Asy.IdRes, "_#1143", "Validation du code Société ERP")
                MessageBox.Show(_oLocal.GetText(Asy.IdRes, "_#1144", "Le code société ERP est obligatoire pour ce type de société, veuillez le saisir, ou annuler vos modifications."), strCaption, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Exit Sub
            End If

            'Code ERP en MAJUSCULES
            If System.Text.RegularExpressions.Regex.Match(txt_Code_ERP.BoxText, "^([A-Z0-9\-_]{4,6})$").Length = 0 Then
                strCaption = _oLocal.GetText(Asy.IdRes, "_#1143", "Validation du code Société ERP")
                MessageBox.Show(_oLocal.GetText(Asy.IdRes, "_#1145", "Le code société ERP ne peut être composé que par les caractères suivants (A-Z,- ou _ ) et avoir une longueur minimum de 4 caractères."), strCaption, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Exit Sub
            End If

            'Presence d'au plus deux caractères spéciaux
            If System.Text.RegularExpressions.Regex.Matches(txt_Code_ERP.BoxText, "([\-_]{1})").Count > 2 Then
                strCaption = _oLocal.GetText(Asy.IdRes, "_#1143", "Validation du code Société ERP")
                MessageBox.Show(_oLocal.GetText(Asy.IdRes, "_#1146", "Le code société ERP contient trop de caractères spéciaux (- , _ ) la limite est de deux."), strCaption, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Exit Sub
            End If

            If Not f_Code_ERP_Est_Unique(txt_Code_ERP.BoxText) Then
                strCaption = _oLocal.GetText(Asy.IdRes, "_#1143", "Validation du code Société ERP")
                MessageBox.Show(_oLocal.GetText(Asy.IdRes, "_#1147", "Le code société ERP %1 existe déjà dans la base, il doit être unique.", txt_Code_ERP.BoxText), strCaption, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Exit Sub
            End If

            _strCode_ERP = txt_Code_ERP.BoxText.ToUpper 'final

        Else
            ' When the type does not require a code and the box is empty, the code is cleared and
            ' flagged as updatable. Otherwise _strCode_ERP keeps the loaded value.
            If txt_Code_ERP.BoxText.Trim.Length = 0 Then
                _strCode_ERP = String.Empty
                _blnMAJ_Code_ERP_Autorisee = True
            End If
        End If
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Hide()

    End Sub

    ''' <summary>
    ''' Returns False when App_Societe was never set, which makes validation report the code as a
    ''' duplicate. The code counts as unique when the id left in intId_Societe after the lookup is
    ''' -1, 0 or this company's own id.
    ''' </summary>
    Private Function f_Code_ERP_Est_Unique(ByVal p_strCodeErp As String) As Boolean
        Dim intId_Societe As Integer = -1
        Dim blnCodeERP_en_Attente_Synchronisation As Boolean = False
        If _App_Societe Is Nothing Then Return False
        _App_Societe.Get_Societe_By_CodeERP(p_strCodeErp, intId_Societe, blnCodeERP_en_Attente_Synchronisation)
        If intId_Societe = _rowSociete.id_societe Or intId_Societe = -1 Or intId_Societe = 0 Then Return True
        Return False
    End Function

    ''' <summary>
    ''' A new company (id 0) is treated as pending sync so its code stays editable. Any exception
    ''' from the check is swallowed and leaves the flag at its previous value.
    ''' </summary>
    Private Sub f_Controler_Code_ERP_Synchronise()

        Dim oAppModif As New AppLayer.claAppModif
        Try
            'cas d'une création je positionne cette variable à True
            If _rowSociete.id_societe = 0 Then
                _blnCodeERP_en_Attente_Synchronisation = True
            Else
                _blnCodeERP_en_Attente_Synchronisation = oAppModif.Est_En_Attente_Synchronisation(eSchemaTable.crmd_societe, _rowSociete.id_societe, 1)
            End If
        Catch ex As Exception
        Finally
            oAppModif = Nothing
        End Try

    End Sub

    Private Sub Formulaire_Saisie_Annuler()
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Hide()
    End Sub

    ''' <summary>
    ''' A cleared selection (-1) is ignored, so Type_Relation_Final keeps the last chosen value.
    ''' </summary>
    Private Sub cbo_Type_Relation_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbo_Type_Relation.SelectedIndexChanged
        If _FormulaireCharge AndAlso cbo_Type_Relation.SelectedIndex <> -1 Then
            _intType_Relation_Final = CInt(cbo_Type_Relation.SelectedValueMember)
            Formulaire_Agencer()
        End If
    End Sub

    Private Sub btn_Annuler_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Annuler.Click
        Formulaire_Saisie_Annuler()
    End Sub

    Private Sub btn_Valider_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Valider.Click
        Formulaire_Saisie_Valider()
    End Sub
End Class
