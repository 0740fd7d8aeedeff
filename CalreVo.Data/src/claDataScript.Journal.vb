Imports System.Collections.Generic
Imports System.Xml


Partial Public MustInherit Class claDataScript


  Public Delegate Sub ProgressionEventHandler(ByRef e As DataScriptEventArg)
  Public Delegate Sub SetDescriptionEventHandler(ByRef e As DataScriptEventArg)
  Public Delegate Sub SetMaxValueEventHandler(ByRef e As DataScriptEventArg)
  Public Delegate Sub RazProgressionEventHandler()

  ''' <summary>
  ''' Détermine le répertoire de base des scripts
  ''' </summary>
  ''' <param name="p_oConnect">Connexion à la bdd</param>
  ''' <param name="p_RepertoireBase">Répertoire de base détecté</param>
  ''' <returns>Vrai si sans erreur</returns>
  ''' <remarks></remarks>
  Public Function DetermineRepertoireBase(ByVal p_oConnect As claDataConnection, ByRef p_RepertoireBase As String) As Boolean
    Dim oDataObjectProvider As New claDataObjectProvider(p_oConnect)

    Dim oDataCommand As claDataCommand
    Dim oDataReader As claDataReader

    ' On utilise que le fichier source des données qui ne peut pas être supprimé
    ' Les autres sans lui sont sans importance

    Dim strRepertoireBase As String

    oDataCommand = oDataObjectProvider.NewDataCommand

    Try

      p_RepertoireBase = String.Empty

      oDataCommand.CommandText = ""
      oDataCommand.ExecuteNonQuery()

      oDataReader = oDataObjectProvider.NewDataReader

      oDataReader.CommandText = "SELECT K.Nom_Cle FROM Cle K INNER JOIN Table_Affaire T ON K.ID_Table=T.ID_Table WHERE T.Nom_Table='Source_Donnees' ORDER BY 1"

      If oDataReader.ExecuteReader() = False Then
        Return False
      End If

      ' On vérifie que le datareader existe bien
      If oDataReader Is Nothing Then
        Throw New Exception("Impossible de récupérer le dataReader")
      End If

      ' Récupère les informations

      With oDataReader
        If .HasRows AndAlso .Read Then
          strRepertoireBase = .GetString(2)
          p_RepertoireBase = strRepertoireBase.Substring(0, strRepertoireBase.LastIndexOf("\") + 1)

          If p_RepertoireBase.EndsWith("\") = False Then p_RepertoireBase = ""
        End If
        .Close()
      End With

      If p_RepertoireBase.Length = 0 Then Return False

    Catch ex As Exception
      ' Une erreur est survenue
      Return False
    End Try

    Return True

  End Function

  ' --------------------------------------------------
  '   Lance toutes les commandes SQL
  ' --------------------------------------------------

  ''' <summary>
  ''' Traitement des données pour la mise à jour globale au niveau des scripts 
  ''' de mise à jour via les commandes SQL
  ''' </summary>
  ''' <returns>Vraie si aucune erreur</returns>
  ''' <remarks></remarks>
  Private Function ExecuteStatements() As Boolean

    Dim oDataObjectProvider As New claDataObjectProvider(_oDataConnection)
    Dim oDataCommand As claDataCommand
    Dim strCommandeSql As String = ""

    For Each strCommandeSql In Lines
      oDataCommand = oDataObjectProvider.NewDataCommand()
      oDataCommand.CommandText = strCommandeSql

      If oDataCommand.ExecuteNonQuery() = False Then
        Throw New Exception("Impossible de lancer la commande SQL " & strCommandeSql & "' : " & Environment.NewLine & "Détail : " & oDataCommand.ErrorMsg)
      End If
    Next
    Return True
  End Function

  ''' <summary>
  ''' Lance une requête scalaire et la trace dans le journal
  ''' </summary>
  ''' <param name="p_strCommandeSql">Requête à lancer</param>
  ''' <returns>Vraie si aucune erreur</returns>
  ''' <remarks></remarks>
  Private Function RunJournalQuery(ByVal p_strCommandeSql As String) As Boolean

    Dim oDataObjectProvider As New claDataObjectProvider(_oDataConnection)
    Dim oDataCommand As claDataCommand

    _strJournal &= p_strCommandeSql & ""

    oDataCommand = oDataObjectProvider.NewDataCommand()

    Try
      oDataCommand.CommandText = p_strCommandeSql

      If oDataCommand.ExecuteScalar() Then
        If oDataCommand.Result IsNot Nothing AndAlso CInt(oDataCommand.Result) = -1 Then
          _strJournal &= ""
          _strJournalWarning &= p_strCommandeSql & ""
          _strJournalWarning &= ""
          _warningCount += 1
        End If
      Else
        _strLastError = oDataCommand.ErrorMsg & "" & p_strCommandeSql
        _strJournal &= oDataCommand.ErrorMsg & ""
        Return False
      End If

    Catch ex As Exception
      _strLastError = ex.Message & "" & p_strCommandeSql
      _strJournal &= ex.Message & ""
      Return False
    End Try

    Return True
  End Function

  ''' <summary>
  ''' Lance une commande SQL et la trace dans le journal
  ''' </summary>
  ''' <param name="p_strCommandeSql">Commande à lancer</param>
  ''' <returns>Vraie si la commande a modifié des lignes</returns>
  ''' <remarks></remarks>
  Private Function RunJournalCommand(ByVal p_strCommandeSql As String) As Boolean

    Dim oDataObjectProvider As New claDataObjectProvider(_oDataConnection)
    Dim oDataCommand As claDataCommand

    _strJournal &= p_strCommandeSql & ""

    oDataCommand = oDataObjectProvider.NewDataCommand()

    Try
      oDataCommand.CommandText = p_strCommandeSql

      If oDataCommand.ExecuteNonQuery() = False OrElse oDataCommand.RowCount = 0 Then
        _strJournal &= ""
        _strJournalWarning &= p_strCommandeSql & ""
        _strJournalWarning &= ""
        _warningCount += 1
        Return False
      End If

    Catch ex As Exception
      _strLastError = ex.Message & "" & p_strCommandeSql
      _strJournal &= ex.Message & ""
      Return False
    End Try

    Return True
  End Function

  ''' <summary>
  ''' Lance une requête scalaire et récupère sa valeur
  ''' </summary>
  ''' <param name="p_strCommandeSql">Requête à lancer</param>
  ''' <param name="p_strValeur">Valeur récupérée</param>
  ''' <returns>Vraie si aucune erreur</returns>
  ''' <remarks></remarks>
  Private Function TryGetScalarValue(ByVal p_strCommandeSql As String, ByRef p_strValeur As String) As Boolean

    Dim oDataObjectProvider As New claDataObjectProvider(_oDataConnection)
    Dim oDataCommand As claDataCommand

    _strJournal &= p_strCommandeSql & ""

    oDataCommand = oDataObjectProvider.NewDataCommand()

    Try
      oDataCommand.CommandText = p_strCommandeSql

      If Not oDataCommand.ExecuteScalar() Then
        _strJournal &= ""
        _strJournalWarning &= p_strCommandeSql & ""
        _strJournalWarning &= ""
        _warningCount += 1
      Else
        p_strValeur = oDataCommand.Result.ToString()
        Return True
      End If

    Catch ex As Exception
      _strLastError = ex.Message & "" & p_strCommandeSql
      _strJournal &= ex.Message & ""
      Return False
    End Try

    Return True
  End Function

  ''' <summary>
  ''' Recherche un élément enfant par son nom
  ''' </summary>
  ''' <param name="p_oNoeudParent">Noeud parent</param>
  ''' <param name="p_strNom">Nom de l'élément recherché</param>
  ''' <returns>L'élément trouvé ou Nothing</returns>
  ''' <remarks></remarks>
  Private Function FindChildElement(ByVal p_oNoeudParent As XmlNode, ByVal p_strNom As String) As XmlNode

    Dim oElement As XmlElement = Nothing

    If p_oNoeudParent Is Nothing Then
      Return Nothing
    End If

    For Each oNoeud As XmlNode In p_oNoeudParent.ChildNodes
      If oNoeud.Name = p_strNom Then
        oElement = CType(oNoeud, XmlElement)
        Exit For
      End If
    Next

    Return oElement
  End Function

  ''' <summary>
  ''' Détermine si une mise à jour est nécessaire d'après les versions des scripts
  ''' </summary>
  ''' <remarks></remarks>
  Private Sub CheckRevisions()

    For Each oInformationScript As stInformationScript In Scripts
      If oInformationScript.intNumRevisionApplication = oInformationScript.intNumRevisionResultat AndAlso oInformationScript.strNumVersionApplication <> oInformationScript.strNumVersionResultat Then
        _updateRequired = True
        Return
      End If
    Next

  End Sub

End Class
