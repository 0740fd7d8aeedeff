' Reads and writes key/value rows of the registry table through a database connection. The
' constructor builds five reusable parameterised commands once. TestRegistry, the single-key read,
' write and delete methods and the prefix delete reuse those commands. The two list fills and the
' cross-database read instead build their SQL text on each call, doubling single quotes. Read
' methods record failures in the inherited ErrorMsg and return a default, while writes and deletes
' throw. ReadKey, WriteKey and both delete methods lowercase their key, so keys that differ only
' in case reach the same row.
Imports CalreVo.Data
Imports ReflexClient.Common

Partial Public Class claDataRegistre
  Inherits claDataAccess


#Region "Déclaration"

  ''' <summary>
  ''' These commands are created by f_Load_Command in the constructor and reused on every call.
  ''' TestRegistry, ReadKey, WriteKey, DeleteKey and DeleteKeysLike depend on them being set.
  ''' </summary>
  Private _oGetRegistryKey As claDataCommand
  Private _oUpdateRegistryKey As claDataCommand
  Private _oInsertReplaceRegistryKey As claDataCommand
  Private _oDeleteRegistryKey As claDataCommand
  Private _oDeleteRegistryLike As claDataCommand


#End Region

#Region "Contructeurs"

  Public Sub New(ByVal p_Cnx As claDataConnection)

    'Utiliser le paramétrage par défaut 
    MyBase.New(0, p_Cnx)

    'Création des commandes qui ont besoin d'être "prepared" par optimisation de la base de données
    f_Load_Command()

  End Sub

#End Region

#Region "Fonctions publics"


  ''' <summary>
  ''' Runs the single-key lookup with the fixed key "TEST REGISTRY" and returns the success flag of
  ''' ExecuteScalar. It is not lowercased, and the result reports whether the query ran, not whether
  ''' that key exists.
  ''' </summary>
  Public Function TestRegistry() As Boolean

    With Me._oGetRegistryKey
      .Parameters(c_k_BDD_Registre) = "TEST REGISTRY"

      Return .ExecuteScalar()

    End With

  End Function

  Public Sub Fill_Liste_Registre(ByRef ds As dsRegistre0, ByVal p_Racine As String)

    Dim _Adapter As claDataAdapter

    _Adapter = _oDataObjectProvider.NewFillAdapter()

    Call f_Raz_Result()

    With _Adapter
      ' Prefix match: single quotes in the root are doubled and % is appended, so a root of O'Neil
      ' gives like 'O''Neil%'. A failed fill is only recorded in ErrorMsg and is not thrown.
      .SelectText = "select " & c_k_BDD_Registre & " , " & c_k_BDD_Value & " from " & gc_Table_SYS_REGISTRE & " where " & c_k_BDD_Registre & " like '" & Replace(p_Racine, "'", "''") & "%'"

      .AddTableMappings(ds.crms_registre.TableName)

      If .Fill(ds) = False Then

        Call f_Catch_Error(.ErrorMsg, .SelectText, "Fill_Liste_Registre", p_Racine)

      End If

    End With


  End Sub

  Public Sub Fill_Liste_Registre_Finissant_par(ByRef ds As dsRegistre0, ByVal p_Racine As String)

    Dim _Adapter As claDataAdapter

    _Adapter = _oDataObjectProvider.NewFillAdapter()

    Call f_Raz_Result()

    With _Adapter
      ' Matches the key with equality rather than a like pattern, using the same quote doubling.
      ' Only rows whose key equals p_Racine exactly as given are filled, since no lowercasing is
      ' applied.
      .SelectText = "select " & c_k_BDD_Registre & " , " & c_k_BDD_Value & " from " & gc_Table_SYS_REGISTRE & " where " & c_k_BDD_Registre & " = '" & Replace(p_Racine, "'", "''") & "'"

      .AddTableMappings(ds.crms_registre.TableName)

      If .Fill(ds) = False Then

        Call f_Catch_Error(.ErrorMsg, .SelectText, "Fill_Liste_Registre_Finissant_par", p_Racine)

      End If

    End With


  End Sub

  Public Function ReadKey_FromBase(ByVal p_DataBase As String, ByVal Key As String, ByVal DefaultValue As String) As String

    Dim oDataCommand As claDataCommand

    oDataCommand = _oDataObjectProvider.NewDataCommand()

    Call f_Raz_Result()

    With oDataCommand
      ' The database name goes into the template unchanged as argument 0, and the quote-doubled
      ' key as argument 1. A failed query and a missing row both return DefaultValue; only
      ' ErrorMsg tells them apart.
      .CommandText = String.Format(c_k_SYS_RSA_Requete_Recuperer_Cle_Depuis_Base, p_DataBase, Replace(Key, "'", "''"))

      If .ExecuteScalar = False Then

        Call f_Catch_Error(.ErrorMsg, "", "ReadKey_FromBase", Key)

        Return DefaultValue
      Else
        If .NotFound Then
          Return DefaultValue
        Else
          Return CType(.Result, String)
        End If

      End If
    End With

  End Function

  Public Function ReadKey(ByVal Key As String, ByVal DefaultValue As String) As String

    With _oGetRegistryKey
      ' Lowercased so the lookup matches keys stored by WriteKey. A query failure records the
      ' error and, like a missing key, returns DefaultValue.
      .Parameters(c_k_BDD_Registre) = Key.ToLower

      If .ExecuteScalar = False Then
        f_Catch_Error(.ErrorMsg, "", "ReadKey", Key)
        Return DefaultValue
      End If

      If .NotFound Then
        Return DefaultValue
      Else
        Return CType(.Result, String)
      End If

    End With

  End Function

  Public Sub WriteKey(ByVal Key As String, ByVal Value As String)

    With _oGetRegistryKey
      .Parameters(c_k_BDD_Registre) = Key.ToLower

      If .ExecuteScalar = False Then
        f_Throw_Error(.ErrorMsg, .CommandText, "WriteKey", Key)
      End If
    End With

    ' The NotFound result of the preceding lookup chooses between insert and update. A failure in
    ' any step throws through f_Throw_Error, so no write runs after a failed lookup.
    If _oGetRegistryKey.NotFound Then
      With _oInsertReplaceRegistryKey
        .Parameters(c_k_BDD_Registre) = Key.ToLower
        .Parameters(c_k_BDD_Value) = Value

        If .ExecuteNonQuery = False Then
          f_Throw_Error(.ErrorMsg, .CommandText, "WriteKey", Key)
        End If
      End With

    Else
      With _oUpdateRegistryKey
        .Parameters(c_k_BDD_Registre) = Key.ToLower
        .Parameters(c_k_BDD_Value) = Value

        If .ExecuteNonQuery = False Then
          f_Throw_Error(.ErrorMsg, .CommandText, "WriteKey", Key)
        End If

      End With

    End If

  End Sub

  Public Sub DeleteKey(ByVal Key As String)
    With _oDeleteRegistryKey
      .Parameters(c_k_BDD_Registre) = Key.ToLower

      If .ExecuteScalar = False Then
        f_Throw_Error(.ErrorMsg, .CommandText, "DeleteKey", Key)
      End If

    End With
  End Sub

  Public Sub DeleteKeysLike(ByVal p_Racine As String)

    Dim i_LRacine As Integer

    i_LRacine = p_Racine.Length

    ' A root shorter than 10 characters throws before anything is deleted: a 9-character root
    ' stops here, while a 10-character root proceeds to the like delete.
    If i_LRacine < 10 Then
      f_Throw_Error("Racine trop courte", "", "DeleteKeysLike", "")
    End If

    'La racine de base est longue 
    'Essayer d'effacer avec un like
    With Me._oDeleteRegistryLike
      ' The root is lowercased and % is appended. For example, "Appli\Module" becomes
      ' "appli\module%", which removes every key starting with that text.
      .Parameters(k_VAL_like) = p_Racine.ToLower & "%"

      If .ExecuteScalar = False Then
        f_Throw_Error(.ErrorMsg, .CommandText, "DeleteKeysLike", p_Racine)
      End If

    End With

  End Sub

#End Region

#Region "Fonctions prives"

  ''' <summary>
  ''' Sets the SQL text and declares the parameters of the five shared commands. Parameter names
  ''' match the placeholders after @, and the like command binds k_VAL_like to the key column.
  ''' </summary>
  Private Sub f_Load_Command()

    _oGetRegistryKey = _oDataObjectProvider.NewDataCommand()
    With _oGetRegistryKey
      .CommandText = "select " & c_k_BDD_Value & " from " & gc_Table_SYS_REGISTRE & " where " & c_k_BDD_Registre & " = @" & c_k_BDD_Registre
      .AddParameter(c_k_BDD_Registre, c_k_BDD_Registre, eDataType.String, False)
    End With

    _oUpdateRegistryKey = _oDataObjectProvider.NewDataCommand()
    With _oUpdateRegistryKey
      .CommandText = "update " & gc_Table_SYS_REGISTRE & " set " & c_k_BDD_Value & " = @" & c_k_BDD_Value & " where " & c_k_BDD_Registre & " = @" & c_k_BDD_Registre
      .AddParameter(c_k_BDD_Registre, c_k_BDD_Registre, eDataType.String, False)
      .AddParameter(c_k_BDD_Value, c_k_BDD_Value, eDataType.String, False)
    End With

    _oInsertReplaceRegistryKey = _oDataObjectProvider.NewDataCommand()
    With _oInsertReplaceRegistryKey
      .CommandText = "insert into " & gc_Table_SYS_REGISTRE & " (" & c_k_BDD_Registre & ", " & c_k_BDD_Value & ") values (@" & c_k_BDD_Registre & ", @" & c_k_BDD_Value & ")"
      .AddParameter(c_k_BDD_Registre, c_k_BDD_Registre, eDataType.String, False)
      .AddParameter(c_k_BDD_Value, c_k_BDD_Value, eDataType.String, False)
    End With

    _oDeleteRegistryKey = _oDataObjectProvider.NewDataCommand()
    With _oDeleteRegistryKey
      .CommandText = "delete from " & gc_Table_SYS_REGISTRE & " where " & c_k_BDD_Registre & " = @" & c_k_BDD_Registre
      .AddParameter(c_k_BDD_Registre, c_k_BDD_Registre, eDataType.String, False)
    End With

    _oDeleteRegistryLike = _oDataObjectProvider.NewDataCommand()
    With _oDeleteRegistryLike
      .CommandText = "delete from " & gc_Table_SYS_REGISTRE & " where " & c_k_BDD_Registre & " like @" & k_VAL_like
      .AddParameter(k_VAL_like, c_k_BDD_Registre, eDataType.String, False)
    End With

  End Sub


#End Region

End Class
