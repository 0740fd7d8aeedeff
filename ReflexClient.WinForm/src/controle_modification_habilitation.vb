' Records one change to a control so that it can be undone later. Positionne_Propriete saves the
' property's current state and applies the new value; Retaure_Valeur later writes the saved value
' back. Visible and Enabled are assigned directly, while any other public instance property is
' read and written through reflection. Each instance holds only one change, so a second call
' overwrites the first record.
Imports System.Reflection
Imports CalreVo.Controls

''' <summary>
''' Permet de sauvegarder une propriété
''' </summary>
Public Class Controle_Modification_Habilitation

    Private _strFonction As String = ""
    Private _objValeur As Object = Nothing
    Private _ctrlControl As Control = Nothing
    Private _EstPropriete As Boolean = False

    ''' <summary>
    ''' The control, the property name and the flag are stored before the Try, so they stay set even
    ''' if applying the value fails. Any exception returns False, including a name the control
    ''' lacks, because GetProperty then returns Nothing.
    ''' </summary>
    Public Function Positionne_Propriete(ByRef p_Ctrl As Control, ByVal p_NomPropriete As String, ByVal p_Val As Object) As Boolean
        _EstPropriete = True
        _ctrlControl = p_Ctrl
        _strFonction = p_NomPropriete
        Try
            Select Case p_NomPropriete
                Case "Visible"
                    _objValeur = True
                    p_Ctrl.Visible = CBool(p_Val)
                Case "Enabled"
                    _objValeur = p_Ctrl.Enabled
                    p_Ctrl.Enabled = CBool(p_Val)
                Case Else
                    Dim myProp As PropertyInfo = p_Ctrl.GetType.GetProperty(p_NomPropriete, BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.InvokeMethod Or BindingFlags.GetProperty Or BindingFlags.SetProperty)
                    ' The old value is read before the new one is written. If SetValue throws
                    ' afterwards, the old value is still kept for restoration.
                    _objValeur = myProp.GetValue(_ctrlControl, Nothing)
                    myProp.SetValue(_ctrlControl, p_Val, Nothing)
            End Select

        Catch ex As Exception
            Return False
        End Try
        Return True

    End Function

    Private Function Restaure_Propriete() As Boolean

        Try
            Select Case _strFonction
                Case "Visible"
                    _ctrlControl.Visible = CBool(_objValeur)
                Case "Enabled"
                    _ctrlControl.Enabled = CBool(_objValeur)
                Case Else
                    Dim myclassForModifValue As PropertyInfo = _ctrlControl.GetType.GetProperty(_strFonction, BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.InvokeMethod Or BindingFlags.GetProperty Or BindingFlags.SetProperty)
                    myclassForModifValue.SetValue(_ctrlControl, _objValeur, Nothing)
            End Select
        Catch ex As Exception
            Return False
        End Try
        Return True
    End Function

    Public Function Positionne_Methode(ByRef p_Ctrl As Control, ByVal p_NomPropriete As String, ByVal p_Val As Object) As Boolean
        _EstPropriete = False

        Return True
    End Function

    Private Function Restaure_Methode() As Boolean

        Return True
    End Function

    ''' <summary>
    ''' Only a change recorded by Positionne_Propriete is undone. Otherwise the method returns True
    ''' without touching any control.
    ''' </summary>
    Public Function Retaure_Valeur() As Boolean
        If _EstPropriete Then
            Return Restaure_Propriete()
        End If
        Return True
    End Function


End Class
