''' <summary>
''' Contrôle de la présence des pilotes clients Oracle sur ce poste.
''' </summary>
Public Class claOracleInfo

    ''' <summary>
    ''' True si le fournisseur OLE DB d'Oracle (ODAC, ProgID OraOLEDB.Oracle) est enregistré.
    ''' </summary>
    Public Function Controler_ODAC() As Boolean
        Try
            Return Type.GetTypeFromProgID("OraOLEDB.Oracle") IsNot Nothing
        Catch
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Vérifie que le pilote .NET d'Oracle attendu par p_DriverName peut être chargé :
    ''' "omda" = Oracle.ManagedDataAccess, tout autre nom (dont "odp") = Oracle.DataAccess.
    ''' Renvoie "" si le pilote est présent, sinon le texte qui explique ce qui manque.
    ''' </summary>
    Public Function Controler_Installation(ByVal p_DriverName As String) As String
        Dim sAssembly As String = If(p_DriverName = "omda", "Oracle.ManagedDataAccess", "Oracle.DataAccess")
        Try
            If Reflection.Assembly.LoadWithPartialName(sAssembly) IsNot Nothing Then Return ""
            Return "Le pilote Oracle '" & sAssembly & "' n'est pas installé sur ce poste."
        Catch ex As Exception
            Return "Le pilote Oracle '" & sAssembly & "' ne peut pas être chargé : " & ex.Message
        End Try
    End Function

End Class
