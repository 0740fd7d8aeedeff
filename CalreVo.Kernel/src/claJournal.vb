Imports System.IO

''' <summary>
''' A log file: one dated line per message. A bare name (no folder) is put in the user's
''' application folder, with ".log" added when it has no extension.
''' </summary>
Public Class claJournal
    Implements IDisposable

    Private ReadOnly _Verrou As New Object()

    ''' <summary>Full path of the log file.</summary>
    Public ReadOnly Property Fichier As String

    ''' <param name="p_Fichier">A path, or a bare name.</param>
    ''' <param name="p_Ajouter">True: go on with an existing file; False: start an empty file.</param>
    Public Sub New(ByVal p_Fichier As String, ByVal p_Ajouter As Boolean)
        Dim l_Fichier As String = p_Fichier
        If Path.GetFileName(l_Fichier) = l_Fichier Then
            If Path.GetExtension(l_Fichier) = "" Then l_Fichier &= ".log"
            l_Fichier = Path.Combine(claXmlIniManager.Get_UserAppData_Path(), l_Fichier)
        End If
        _Fichier = l_Fichier
        Directory.CreateDirectory(Path.GetDirectoryName(Path.GetFullPath(_Fichier)))
        If Not p_Ajouter OrElse Not File.Exists(_Fichier) Then File.WriteAllText(_Fichier, "")
    End Sub

    Public Sub AjouterInfo(ByVal p_Message As String)
        f_Ecrire("INFO", p_Message)
    End Sub

    Public Sub AjouterWarning(ByVal p_Message As String)
        f_Ecrire("WARNING", p_Message)
    End Sub

    Private Sub f_Ecrire(ByVal p_Niveau As String, ByVal p_Message As String)
        SyncLock _Verrou
            File.AppendAllText(_Fichier, DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss") & " " & p_Niveau.PadRight(7) & " " & p_Message & Environment.NewLine)
        End SyncLock
    End Sub

    ''' <summary>Keeps only the last p_NbLignes lines of the file.</summary>
    Public Sub PurgerJournal(ByVal p_NbLignes As Integer)
        SyncLock _Verrou
            Dim l_Lignes As String() = File.ReadAllLines(_Fichier)
            If l_Lignes.Length > p_NbLignes Then File.WriteAllLines(_Fichier, l_Lignes.Skip(l_Lignes.Length - p_NbLignes))
        End SyncLock
    End Sub

    ''' <summary>Nothing stays open between two messages; kept for the callers that close their journal.</summary>
    Public Sub Dispose() Implements IDisposable.Dispose
    End Sub

End Class
