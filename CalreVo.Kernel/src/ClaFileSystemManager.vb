Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Text

''' <summary>Paths of files kept in the database, written so that every user's machine can reach them.</summary>
Public Class ClaFileSystemManager

    Public ReadOnly Property ErrorMsg As String = ""

    <DllImport("mpr.dll", CharSet:=CharSet.Unicode)>
    Private Shared Function WNetGetConnection(ByVal localName As String, ByVal remoteName As StringBuilder, ByRef length As Integer) As Integer
    End Function

    ''' <summary>
    ''' The full path of p_Chemin, with the drive of a mapped network drive (Windows) replaced by
    ''' its share (\\server\share\...). Local paths stay local. False, with ErrorMsg, when the
    ''' path is not valid.
    ''' </summary>
    Public Function TryConvertToUNC(ByVal p_Chemin As String, ByRef p_CheminUNC As String) As Boolean
        _ErrorMsg = ""
        Try
            p_CheminUNC = Path.GetFullPath(p_Chemin)
            Dim l_Racine As String = Path.GetPathRoot(p_CheminUNC)
            If Environment.OSVersion.Platform = PlatformID.Win32NT AndAlso l_Racine.Length >= 2 AndAlso l_Racine(1) = ":"c _
               AndAlso New DriveInfo(l_Racine).DriveType = DriveType.Network Then
                Dim l_Partage As New StringBuilder(512)
                Dim l_Longueur As Integer = l_Partage.Capacity
                If WNetGetConnection(l_Racine.Substring(0, 2), l_Partage, l_Longueur) = 0 Then
                    p_CheminUNC = Path.Combine(l_Partage.ToString(), p_CheminUNC.Substring(l_Racine.Length))
                End If
            End If
            Return True
        Catch ex As Exception
            _ErrorMsg = ex.Message
            Return False
        End Try
    End Function

End Class
