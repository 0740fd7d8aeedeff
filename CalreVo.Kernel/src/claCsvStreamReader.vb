Imports System.Globalization
Imports System.IO
Imports System.Text

''' <summary>
''' Reads a CSV file row by row: fields split on the separator (";" by default), quoted fields
''' may hold separators, doubled quotes and line breaks.
''' </summary>
Public Class claCsvStreamReader
    Implements IDisposable

    Private ReadOnly _Reader As StreamReader
    Private ReadOnly _Separateur As Char

    ''' <summary>The fields of the row last read.</summary>
    Public ReadOnly Property Row As New List(Of String)

    Public Sub New(ByVal p_Chemin As String, Optional ByVal p_Separateur As Char = ";"c)
        _Reader = New StreamReader(p_Chemin, Encoding.Default, True)
        _Separateur = p_Separateur
    End Sub

    ''' <summary>Reads the next row into Row; False at the end of the file.</summary>
    Public Function ReadLine() As Boolean
        Row.Clear()
        Dim l_Ligne As String = _Reader.ReadLine()
        If l_Ligne Is Nothing Then Return False
        Dim l_Champ As New StringBuilder()
        Dim l_EntreGuillemets As Boolean = False
        Dim i As Integer = 0
        Do
            If i >= l_Ligne.Length Then
                If Not l_EntreGuillemets Then Exit Do
                ' A quoted field goes on over the next line.
                Dim l_Suite As String = _Reader.ReadLine()
                If l_Suite Is Nothing Then Exit Do
                l_Champ.Append(vbCrLf)
                l_Ligne = l_Suite : i = 0
                Continue Do
            End If
            Dim c As Char = l_Ligne(i)
            If l_EntreGuillemets Then
                If c = """"c Then
                    If i + 1 < l_Ligne.Length AndAlso l_Ligne(i + 1) = """"c Then
                        l_Champ.Append(c) : i += 1
                    Else
                        l_EntreGuillemets = False
                    End If
                Else
                    l_Champ.Append(c)
                End If
            ElseIf c = """"c Then
                l_EntreGuillemets = True
            ElseIf c = _Separateur Then
                Row.Add(l_Champ.ToString()) : l_Champ.Clear()
            Else
                l_Champ.Append(c)
            End If
            i += 1
        Loop
        Row.Add(l_Champ.ToString())
        Return True
    End Function

    Public Function GetStringValue(ByVal p_Index As Integer) As String
        Return Row(p_Index)
    End Function

    ''' <summary>1/true/vrai/oui/yes/x (any case) are True, anything else False.</summary>
    Public Function GetBooleanValue(ByVal p_Index As Integer) As Boolean
        Select Case Row(p_Index).Trim().ToLowerInvariant()
            Case "1", "true", "vrai", "oui", "yes", "x", "-1" : Return True
            Case Else : Return False
        End Select
    End Function

    ''' <summary>A number written with a comma or a point as decimal mark; empty is 0.</summary>
    Public Function GetDecimalValue(ByVal p_Index As Integer) As Decimal
        Dim l_Texte As String = Row(p_Index).Trim().Replace(" ", "").Replace(ChrW(160), "").Replace(",", ".")
        If l_Texte = "" Then Return 0D
        Return Decimal.Parse(l_Texte, NumberStyles.Float, CultureInfo.InvariantCulture)
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        _Reader.Dispose()
    End Sub

End Class
