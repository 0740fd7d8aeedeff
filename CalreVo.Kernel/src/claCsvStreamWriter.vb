Imports System.IO
Imports System.Text

''' <summary>
''' Writes a CSV file value by value: AddValue adds a field to the current row (separated by the
''' separator, quoted when it holds the separator, a quote or a line break), NewLine starts a row.
''' The counterpart of claCsvStreamReader.
''' </summary>
Public Class claCsvStreamWriter
    Implements IDisposable

    Private ReadOnly _Writer As StreamWriter
    Private ReadOnly _Separateur As String
    Private _DebutDeLigne As Boolean = True

    Public Sub New(ByVal p_Chemin As String, ByVal p_Separateur As String, ByVal p_Ajouter As Boolean, Optional ByVal p_Encodage As Encoding = Nothing)
        _Writer = New StreamWriter(p_Chemin, p_Ajouter, If(p_Encodage, Encoding.Default))
        _Separateur = p_Separateur
    End Sub

    Public Sub AddValue(ByVal p_Valeur As Object)
        Dim l_Texte As String = If(p_Valeur Is Nothing OrElse IsDBNull(p_Valeur), "", Convert.ToString(p_Valeur))
        If l_Texte.Contains(_Separateur) OrElse l_Texte.Contains("""") OrElse l_Texte.Contains(vbCr) OrElse l_Texte.Contains(vbLf) Then
            l_Texte = """" & l_Texte.Replace("""", """""") & """"
        End If
        If Not _DebutDeLigne Then _Writer.Write(_Separateur)
        _Writer.Write(l_Texte)
        _DebutDeLigne = False
    End Sub

    Public Sub NewLine()
        _Writer.WriteLine()
        _DebutDeLigne = True
    End Sub

    Public Sub Close()
        _Writer.Close()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        _Writer.Dispose()
    End Sub
End Class
