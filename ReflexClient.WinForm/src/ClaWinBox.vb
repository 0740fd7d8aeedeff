' Wraps MessageBox.Show so that each dialog is owned by the one form given at construction and
' stays modal over it. When a caller passes no title or a blank one, the form's caption is used
' instead. The informational, warning, error and yes/no variants differ only in their icon and
' buttons.
Imports System.Windows.Forms
Imports CalreVo.Kernel

Public Class claWinBox

    Private _Form As Form
    Public Sub New(ByVal p_form As Form)
        _Form = p_form
    End Sub

    ''' <summary>
    ''' The icon defaults to Information, but the caller can pass any MessageBoxIcon.
    ''' </summary>
    Public Sub AffMsg(ByVal p_msg As String, Optional ByVal p_titre As String = "", Optional p_icon As MessageBoxIcon = MessageBoxIcon.Information)
        If String.IsNullOrWhiteSpace(p_titre) Then
            p_titre = _Form.Text
        End If
        MessageBox.Show(_Form, p_msg, p_titre, MessageBoxButtons.OK, p_icon)
    End Sub

    Public Sub AffMsg_Selectionner_ligne()
        Dim l_msg As String
        ' The text comes from the localisation service under key _#0405, with the French sentence
        ' as the fallback.
        l_msg = g_Local.GetText(Asy.IdRes, "_#0405", "Merci de sélectionner une ligne au préalable.")
        MessageBox.Show(_Form, l_msg, _Form.Text, MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub

    Public Sub AffMsg_Warning(ByVal p_msg As String, Optional ByVal p_titre As String = "")
        If String.IsNullOrWhiteSpace(p_titre) Then
            p_titre = _Form.Text
        End If
        MessageBox.Show(_Form, p_msg, p_titre, MessageBoxButtons.OK, MessageBoxIcon.Warning)
    End Sub

    Public Sub AffMsg_Erreur(ByVal p_msg As String, Optional ByVal p_titre As String = "")
        If String.IsNullOrWhiteSpace(p_titre) Then
            p_titre = _Form.Text
        End If
        MessageBox.Show(_Form, p_msg, p_titre, MessageBoxButtons.OK, MessageBoxIcon.Error)
    End Sub

    Public Function AffMsg_Question_YesNo(ByVal p_msg As String, Optional ByVal p_titre As String = "", Optional p_icon As MessageBoxIcon = MessageBoxIcon.Question) As DialogResult
        If String.IsNullOrWhiteSpace(p_titre) Then
            p_titre = _Form.Text
        End If
        ' Returns DialogResult.Yes or DialogResult.No for the caller to branch on.
        Return MessageBox.Show(_Form, p_msg, p_titre, MessageBoxButtons.YesNo, p_icon)
    End Function

End Class
