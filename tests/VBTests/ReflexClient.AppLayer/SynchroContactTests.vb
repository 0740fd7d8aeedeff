Imports System.IO
Imports System.Reflection
Imports System.Runtime.Serialization
Imports ReflexClient.AppLayer
Imports ReflexClient.Common

' The contact synchronisation (claAppSynchroContact) checks the saved list it is given before it writes
' to the agenda source; the source is not reached when the list holds no contact.
Public Class SynchroContactTests

    <Fact>
    Public Sub ListHoldingTheColumnsTheSynchronisationReadsPassesItsCheck()
        ' GetUninitializedObject builds the instance without running any constructor, so the bag,
        ' the data set and the journal are set by reflection below and any other field keeps its
        ' default value.
        Dim l_Synchro = CType(FormatterServices.GetUninitializedObject(GetType(claAppSynchroContact)), claAppSynchroContact)
        Dim l_ds As New DataSet
        Dim l_Table As DataTable = l_ds.Tables.Add("table1")
        ' The table gets these columns but no row, so the list handed to the check holds no
        ' contact.
        For Each l_Colonne In {"ID_CONTACT", "UID_SYNC", "DATE_MODIF", "DATE_SYNC", "NOM", "PRENOM", "EMAIL_PERSO", "EMAIL_PRO", "FONCTION",
                               "TEL_PRINCIPAL", "TEL_PRO", "TEL_PERSO", "TEL_CELLULAIRE", "TEL_AUTRE", "FAX_PRO", "SOCIETE"}
            l_Table.Columns.Add(l_Colonne)
        Next
        ' A GUID in the file name gives each run its own journal file.
        Dim l_Fichier As String = Path.Combine(Path.GetTempPath(), "p004_contacts_" & Guid.NewGuid().ToString("N") & ".log")
        Dim l_Champs As BindingFlags = BindingFlags.NonPublic Or BindingFlags.Instance
        ' The bag field is looked up on claAppRoot's type, and the other two fields on
        ' claAppSynchroContact's.
        GetType(claAppRoot).GetField("_oBag", l_Champs).SetValue(l_Synchro, New claBag(False))
        GetType(claAppSynchroContact).GetField("m_dsContacts", l_Champs).SetValue(l_Synchro, l_ds)
        GetType(claAppSynchroContact).GetField("m_oJournal", l_Champs).SetValue(l_Synchro, New CalreVo.Kernel.claJournal(l_Fichier, False))
        Try
            ' The journal's text is the failure message, so a refused check shows what the
            ' synchronisation logged.
            Assert.True(l_Synchro.Effectuer_Synchro_Contact(), File.ReadAllText(l_Fichier))
        Finally
            File.Delete(l_Fichier)
        End Try
    End Sub

End Class
