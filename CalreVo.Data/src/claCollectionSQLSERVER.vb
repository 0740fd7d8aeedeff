Imports System.Data.Sql

''' <summary>
''' Liste des serveurs Sql installes sur le poste
''' </summary>
Public Class claCollectionSQLSERVER

    Private mo_dictionaryServeurs As SortedList(Of String, claInstanceSQLSERVER)

    Public Sub New()
        If (mo_dictionaryServeurs Is Nothing) Then
            ' Creer la collection si elle n'existe pas.
            mo_dictionaryServeurs = New SortedList(Of String, claInstanceSQLSERVER)()
            ' charger les instances et serveurs SQL existants dans le réeseau
            cgListerServeurs()
        End If
    End Sub

    ''' <summary>
    ''' donne La liste Des serveurs Sql installes Sur Le poste
    ''' </summary>
    Public ReadOnly Property Instances() As List(Of claInstanceSQLSERVER)
        Get
            '
            ' retourner la liste des instances par ordre alphabétique
            '
            Dim lo_instanceListe As New List(Of claInstanceSQLSERVER)()
            For Each lo_instance As claInstanceSQLSERVER In mo_dictionaryServeurs.Values
                If lo_instance.NomInstance = String.Empty Then
                    lo_instanceListe.Add(lo_instance)
                End If
            Next
            Return lo_instanceListe
        End Get
    End Property

    ''' <summary>
    ''' retourne une instance de serveur Sql
    ''' </summary>
    ''' <param name="p_Identifiant">identifiant de l'instance</param>
    Public Function getInstance(ByVal p_Identifiant As Integer) As claInstanceSQLSERVER
        For Each lo_instance In Instances
            If lo_instance.Id = p_Identifiant Then
                Return lo_instance

            End If

        Next
        Return Nothing

    End Function

    ''' <summary>
    ''' retourne une instance de serveur Sql
    ''' </summary>
    ''' <param name="p_nomServeur">Nom de serveur</param>
    ''' <param name="p_Instance">nom de l'instance</param>
    Public Function getInstance(ByVal p_nomServeur As String, ByVal p_Instance As String) As claInstanceSQLSERVER
        For Each lo_instance In Instances
            If lo_instance.NomServeur = p_nomServeur And lo_instance.NomInstance = p_Instance Then
                Return lo_instance
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Charger les serveurs SQL installés
    ''' </summary>
    Private Sub cgListerServeurs()
        '
        ' S'assurer qu'on rafraîchit la liste des instances disponibles(au cas ou une instance aurait été rajoutée)
        '
        Dim lo_instance As SqlDataSourceEnumerator = SqlDataSourceEnumerator.Instance
        '
        ' Ajouter une instance generique servant de reference
        '
        Dim lo_ref As New claInstanceSQLSERVER()
        lo_ref.Id = 0
        mo_dictionaryServeurs.Add(lo_ref.Serveur_Instance, lo_ref)
        Dim lo_dt As DataTable = lo_instance.GetDataSources()
        '
        ' Traiter les serveurs et instances retournés
        '
        For Each ligne As DataRow In lo_dt.Rows
            Dim lo_serveur As claInstanceSQLSERVER

            lo_serveur = New claInstanceSQLSERVER()
            lo_serveur.NomInstance = IIf(IsDBNull(ligne.Item(gx_NOM_DE_L_INSTANCE)), String.Empty, ligne.Item(gx_NOM_DE_L_INSTANCE))
            lo_serveur.NomServeur = ligne.Item(gx_SERVER_NAME)

            If Not IsDBNull(ligne.Item(gx_ESTcLUSTER)) Then

                lo_serveur.EstCluster = IIf(ligne.Item(gx_ESTcLUSTER) = gx_RETOUR_CLUSTER_NON_DISPONIBLE, False, True)

            End If

            lo_serveur.NumeroVersion = IIf(IsDBNull(ligne.Item(gx_NUMERO_VERSION)), String.Empty, ligne.Item(gx_NUMERO_VERSION))
            '
            ' Lui assigner un identifiant
            '
            lo_serveur.Id = mo_dictionaryServeurs.Count

            ' Ajouter l'instance dans la liste
            mo_dictionaryServeurs.Add(lo_serveur.Serveur_Instance, lo_serveur)
        Next
        lo_dt = Nothing
    End Sub

End Class

''' <summary>
''' definit une instance  de serveur Sql
''' </summary>
Public Class claInstanceSQLSERVER
    Implements IComparable

    Dim ms_nomServeur As String = String.Empty
    Private ms_nomInstance As String = String.Empty
    Private mb_estCluster As Boolean = False
    Private ms_numeroVersion As String = String.Empty
    Private mi_identifiant As Integer = 0

    Public Property NomServeur() As String
        Get
            Return ms_nomServeur
        End Get
        Set(ByVal value As String)
            ms_nomServeur = value
        End Set
    End Property

    Public Property NomInstance() As String
        Get
            Return ms_nomInstance
        End Get
        Set(ByVal value As String)
            ms_nomInstance = value
        End Set
    End Property

    Public Property NumeroVersion() As String
        Get
            Return ms_numeroVersion
        End Get
        Set(ByVal value As String)
            ms_numeroVersion = value
        End Set
    End Property

    Public Property EstCluster() As Boolean
        Get
            Return mb_estCluster
        End Get
        Set(ByVal value As Boolean)
            mb_estCluster = value
        End Set
    End Property

    ''' <summary>
    ''' retourne le nom du serveru SQL ainsi que le nom de son instance
    ''' </summary>
    Public ReadOnly Property Serveur_Instance() As String
        Get
            If ms_nomInstance <> String.Empty Then
                Return ms_nomServeur & gx_SEPARATEUR_SERVEUR_INSTANCE & ms_nomInstance
            End If
            Return ms_nomServeur

        End Get
    End Property

    Public Property Id() As Integer
        Get
            Return mi_identifiant
        End Get
        Set(ByVal value As Integer)
            mi_identifiant = value
        End Set
    End Property

    Public Function CompareTo(ByVal obj As Object) As Integer Implements System.IComparable.CompareTo
        Dim ret As Integer


        Dim lo_serveur As claInstanceSQLSERVER = TryCast(obj, claInstanceSQLSERVER)
        If (lo_serveur Is Nothing) Then
            ret = 1

        Else
            ret = Serveur_Instance.CompareTo(CType(obj, claInstanceSQLSERVER).Serveur_Instance)


        End If
        Return ret

    End Function
End Class
