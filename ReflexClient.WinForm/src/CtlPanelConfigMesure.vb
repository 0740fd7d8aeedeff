' Sets up a configuration panel with a cube group and a list group. Initialiser keeps the supplied
' bag and fills every caption with localized text. Agencer enables or greys out each group's
' detail controls from that group's checkbox, and runs again whenever either checkbox changes.
#Region "Imports"
Imports ReflexClient.Common
#End Region

Public Class CtlPanelConfigMesure
#Region "Attributes"
    ''' <summary>
    ''' Set only by Initialiser.
    ''' </summary>
    Private _oBag As claBag
#End Region
#Region "Methods"
    Public Sub Initialiser(ByVal p_oBag As claBag)
        _oBag = p_oBag
        ' Captions come from g_Local and Asy.IdRes, not from the bag.
        f_Localiser()
    End Sub
    Public Sub Agencer()
        ' The decimal-digit controls and the three colour radio buttons follow only the cube
        ' checkbox; their values are kept while disabled.
        If chk_CubeEnabled.Checked Then
            lbl_Cube_DecimalDigits.Enabled = True
            upd_Cube_DecimalDigits.Enabled = True
            rad_ColorInverted.Enabled = True
            rad_ColorNormal.Enabled = True
            rad_NoColor.Enabled = True
        Else
            lbl_Cube_DecimalDigits.Enabled = False
            upd_Cube_DecimalDigits.Enabled = False
            rad_ColorInverted.Enabled = False
            rad_ColorNormal.Enabled = False
            rad_NoColor.Enabled = False
        End If
        ' The list group follows only chk_Listes, independently of the cube checkbox.
        If chk_Listes.Checked Then
            lbl_List_DecimalDigits.Enabled = True
            upd_List_DecimalDigits.Enabled = True
            chk_List_SumVisible.Enabled = True
            txt_List_Width.Enabled = True
        Else
            lbl_List_DecimalDigits.Enabled = False
            upd_List_DecimalDigits.Enabled = False
            chk_List_SumVisible.Enabled = False
            txt_List_Width.Enabled = False
        End If
    End Sub

#Region "Private"
    Private Sub f_Localiser()
        ' Each caption is fetched by key, with French text passed as the third argument.
        grp_Cube.Text = g_Local.GetText(Asy.IdRes, "_#0996", "Cubes")
        grp_Liste.Text = g_Local.GetText(Asy.IdRes, "_#0997", "Listes paramètrables")
        chk_CubeEnabled.Text = g_Local.GetText(Asy.IdRes, "_#1000", "Disponible dans les cubes")
        lbl_Cube_DecimalDigits.Text = g_Local.GetText(Asy.IdRes, "_#0425", "Nombre de décimales")
        rad_NoColor.Text = g_Local.GetText(Asy.IdRes, "_#0901", "Sans colorisation")
        rad_ColorNormal.Text = g_Local.GetText(Asy.IdRes, "_#0902", "Colorisation normale (valeurs négatives en ROUGE, positives en VERT)")
        rad_ColorInverted.Text = g_Local.GetText(Asy.IdRes, "_#0903", "Colorisation inversée (valeurs négatives en VERT, positives en ROUGE)")
        chk_Listes.Text = g_Local.GetText(Asy.IdRes, "_#1001", "Disponible dans les listes")
        ' Both decimal-digit labels reuse key _#0425 with the same French text.
        lbl_List_DecimalDigits.Text = g_Local.GetText(Asy.IdRes, "_#0425", "Nombre de décimales")
        chk_List_SumVisible.Text = g_Local.GetText(Asy.IdRes, "_#1002", "Affichage du total en bas de la liste")
        ' The width field is captioned through LabelText rather than Text.
        txt_List_Width.LabelText = g_Local.GetText(Asy.IdRes, "_#1003", "Largeur de la colonne")
    End Sub
    ''' <summary>
    ''' One handler serves both checkboxes, so a change to either re-evaluates both groups.
    ''' </summary>
    Private Sub chk_CubeListes_CheckedChanged(sender As Object, e As EventArgs) Handles chk_CubeEnabled.CheckedChanged, chk_Listes.CheckedChanged
        Agencer()
    End Sub
#End Region
#End Region
End Class
