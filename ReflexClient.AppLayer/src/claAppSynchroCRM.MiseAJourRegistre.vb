Imports ReflexClient.Common

Partial Public Class claAppSynchroCRM
    Inherits claAppRoot

#Region " Enregistrements - Connexion - Paramétrage "

    ''' <summary>
    ''' Copies a fixed sequence of server registry values into the local registry, one read and one
    ''' write per pair, then copies the schema keys of six tables. Every pair writes whatever value
    ''' it read, except the guarded pair below.
    ''' </summary>
    Private Sub pMiseAJourRegistre()
        Dim sValeur As String = m_oReflexDbServeur.Registre.ReadKey("", "")
        m_oReflexDbClientLocale.Registre.WriteKey("", sValeur)
        sValeur = m_oReflexDbServeur.Registre.ReadKey("", "")
        m_oReflexDbClientLocale.Registre.WriteKey("", sValeur)
        sValeur = m_oReflexDbServeur.Registre.ReadKey("", "")
        m_oReflexDbClientLocale.Registre.WriteKey("", sValeur)
        sValeur = m_oReflexDbServeur.Registre.ReadKey("", "")
        m_oReflexDbClientLocale.Registre.WriteKey("", sValeur)
        sValeur = m_oReflexDbServeur.Registre.ReadKey("", "")
        m_oReflexDbClientLocale.Registre.WriteKey("", sValeur)
        sValeur = m_oReflexDbServeur.Registre.ReadKey("", "")
        m_oReflexDbClientLocale.Registre.WriteKey("", sValeur)
        sValeur = m_oReflexDbServeur.Registre.ReadKey("", "")
        m_oReflexDbClientLocale.Registre.WriteKey("", sValeur)
        sValeur = m_oReflexDbServeur.Registre.ReadKey("", "")
        m_oReflexDbClientLocale.Registre.WriteKey("", sValeur)
        sValeur = m_oReflexDbServeur.Registre.ReadKey("", "")
        m_oReflexDbClientLocale.Registre.WriteKey("", sValeur)
        sValeur = m_oReflexDbServeur.Registre.ReadKey("", "")
        m_oReflexDbClientLocale.Registre.WriteKey("", sValeur)
        sValeur = m_oReflexDbServeur.Registre.ReadKey("", "")
        m_oReflexDbClientLocale.Registre.WriteKey("", sValeur)
        sValeur = m_oReflexDbServeur.Registre.ReadKey("", "")
        m_oReflexDbClientLocale.Registre.WriteKey("", sValeur)
        sValeur = m_oReflexDbServeur.Registre.ReadKey("", "")
        m_oReflexDbClientLocale.Registre.WriteKey("", sValeur)
        sValeur = m_oReflexDbServeur.Registre.ReadKey("", "")
        m_oReflexDbClientLocale.Registre.WriteKey("", sValeur)
        sValeur = m_oReflexDbServeur.Registre.ReadKey("", "")
        m_oReflexDbClientLocale.Registre.WriteKey("", sValeur)
        sValeur = m_oReflexDbServeur.Registre.ReadKey("", "")
        m_oReflexDbClientLocale.Registre.WriteKey("", sValeur)
        sValeur = m_oReflexDbServeur.Registre.ReadKey("", "")
        m_oReflexDbClientLocale.Registre.WriteKey("", sValeur)
        sValeur = m_oReflexDbServeur.Registre.ReadKey("", "")
        m_oReflexDbClientLocale.Registre.WriteKey("", sValeur)
        sValeur = m_oReflexDbServeur.Registre.ReadKey("", "")
        m_oReflexDbClientLocale.Registre.WriteKey("", sValeur)
        sValeur = m_oReflexDbServeur.Registre.ReadKey("", "")
        m_oReflexDbClientLocale.Registre.WriteKey("", sValeur)
        sValeur = m_oReflexDbServeur.Registre.ReadKey("", "")
        ' Only this pair checks the length, so an empty server value here leaves the local value
        ' untouched, while the other pairs overwrite it.
        If sValeur.Length > 0 Then m_oReflexDbClientLocale.Registre.WriteKey("", sValeur)
        sValeur = m_oReflexDbServeur.Registre.ReadKey("", "")
        m_oReflexDbClientLocale.Registre.WriteKey("", sValeur)
        sValeur = m_oReflexDbServeur.Registre.ReadKey("", "")
        m_oReflexDbClientLocale.Registre.WriteKey("", sValeur)
        sValeur = m_oReflexDbServeur.Registre.ReadKey("", "")
        m_oReflexDbClientLocale.Registre.WriteKey("", sValeur)

        ' Only these six tables have their schema key copied by this method.
        pMiseAJourSchema(eSchemaTable.Utilisateurs)
        pMiseAJourSchema(eSchemaTable.Clients)
        pMiseAJourSchema(eSchemaTable.Contacts)
        pMiseAJourSchema(eSchemaTable.Actions)
        pMiseAJourSchema(eSchemaTable.Opportunites)
        pMiseAJourSchema(eSchemaTable.Documents)
    End Sub
    ''' <summary>
    ''' Copies every row that Fill_Liste_Registre loads into the local registry under the same key
    ''' and value, rather than using a fixed list of pairs as pMiseAJourRegistre does.
    ''' </summary>
    Private Sub pMiseAJourReflexParamSystem()
        Dim dt As New dsRegistre0
        m_oReflexDbServeur.Registre.Fill_Liste_Registre(dt, "")
        For Each drw As dsRegistre0.crms_registreRow In dt.crms_registre.Rows
            m_oReflexDbClientLocale.Registre.WriteKey(drw.cle, drw.valeur)
        Next
    End Sub
    ''' <summary>
    ''' The key is "Schema\crms" followed by the enum's integer value; for example, a member equal
    ''' to 3 gives "Schema\crms3". An empty or missing server value leaves the local key as it was.
    ''' </summary>
    Private Sub pMiseAJourSchema(ByVal eST As eSchemaTable)
        Dim sVal As String = m_oReflexDbServeur.Registre.ReadKey("Schema\crms" & CStr(CInt(eST)), "")
        If sVal.Length > 0 Then m_oReflexDbClientLocale.Registre.WriteKey("Schema\crms" & CStr(CInt(eST)), sVal)
    End Sub
#End Region

End Class
