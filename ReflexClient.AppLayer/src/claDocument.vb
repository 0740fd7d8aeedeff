Imports System.IO
Imports System.IO.Compression
Imports System.Security.Cryptography

Namespace Global.CalreVo.Doc

    ''' <summary>
    ''' Un document joint : ses données en mémoire, compressées (archive zip d'une entrée portant le nom
    ''' du fichier) ou non, et l'empreinte MD5 des données courantes.
    ''' </summary>
    Public Class claDocument

        Private _NomFichier As String
        Private _TailleMax_Mo As Integer
        Private _Donnees As Byte()
        Private _Message_Erreur As String = ""

        Public Sub New(ByVal p_NomFichier As String, ByVal p_TailleMax_Mo As Integer)
            _NomFichier = p_NomFichier
            _TailleMax_Mo = p_TailleMax_Mo
            _Donnees = New Byte() {}
        End Sub

        ''' <summary>Données courantes (compressées après CompresserZIP, d'origine après DecompresserZIP).</summary>
        Public ReadOnly Property Donnees As Byte()
            Get
                Return _Donnees
            End Get
        End Property

        Public ReadOnly Property Message_Erreur As String
            Get
                Return _Message_Erreur
            End Get
        End Property

        ''' <summary>Charge le contenu d'un fichier ; p_Compresse : le fichier est déjà une archive zip.</summary>
        Public Sub ChargerDonnees(ByVal p_Chemin As String, ByVal p_Compresse As Boolean)
            ChargerDonnees(File.ReadAllBytes(p_Chemin), p_Compresse)
        End Sub

        ''' <summary>Charge des données ; p_Compresse : ce sont celles d'une archive zip.</summary>
        Public Sub ChargerDonnees(ByVal p_Donnees As Byte(), ByVal p_Compresse As Boolean)
            If Not p_Compresse AndAlso _TailleMax_Mo > 0 AndAlso p_Donnees.Length > _TailleMax_Mo * 1024L * 1024L Then
                Throw New ArgumentException(String.Format("Le document {0} dépasse {1} Mo.", _NomFichier, _TailleMax_Mo))
            End If
            _Donnees = p_Donnees
        End Sub

        ''' <summary>Empreinte MD5 des données courantes, en hexadécimal.</summary>
        Public Function GetChaineMD5() As String
            Using l_Md5 As MD5 = MD5.Create()
                Return BitConverter.ToString(l_Md5.ComputeHash(_Donnees)).Replace("-", "")
            End Using
        End Function

        ''' <summary>Remplace les données par une archive zip qui les contient.</summary>
        Public Function CompresserZIP() As Boolean
            _Message_Erreur = ""
            Try
                Using l_Flux As New MemoryStream()
                    Using l_Archive As New ZipArchive(l_Flux, ZipArchiveMode.Create, True)
                        Using l_Entree As Stream = l_Archive.CreateEntry(If(String.IsNullOrEmpty(_NomFichier), "document", _NomFichier), CompressionLevel.Optimal).Open()
                            l_Entree.Write(_Donnees, 0, _Donnees.Length)
                        End Using
                    End Using
                    _Donnees = l_Flux.ToArray()
                End Using
                Return True
            Catch ex As Exception
                _Message_Erreur = ex.Message
                Return False
            End Try
        End Function

        ''' <summary>Remplace l'archive zip par les données de sa première entrée.</summary>
        Public Function DecompresserZIP() As Boolean
            _Message_Erreur = ""
            Try
                Using l_Archive As New ZipArchive(New MemoryStream(_Donnees), ZipArchiveMode.Read)
                    If l_Archive.Entries.Count = 0 Then
                        _Message_Erreur = "Archive vide."
                        Return False
                    End If
                    Using l_Entree As Stream = l_Archive.Entries(0).Open(), l_Flux As New MemoryStream()
                        l_Entree.CopyTo(l_Flux)
                        _Donnees = l_Flux.ToArray()
                    End Using
                End Using
                Return True
            Catch ex As Exception
                _Message_Erreur = ex.Message
                Return False
            End Try
        End Function

    End Class

End Namespace
