Imports System.Reflection
Imports System.Runtime.Serialization
Imports ReflexClient.AppLayer
Imports ReflexClient.Common

' Rules of the CRM client/server synchronisation (claAppSynchroCRM) that run without a server: a table
' brought from one base to the other, and the progress a session reports to the screens that follow it.
Public Class SynchroCRMTests

    ' The constructors need a client base; these rules use none.
    Private Shared Function Synchro() As claAppSynchroCRM
        Return CType(FormatterServices.GetUninitializedObject(GetType(claAppSynchroCRM)), claAppSynchroCRM)
    End Function

    Private Shared Function Appeler(ByVal p_Synchro As claAppSynchroCRM, ByVal p_Nom As String, ByVal ParamArray p_Args() As Object) As Object
        Return GetType(claAppSynchroCRM).GetMethod(p_Nom, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(p_Synchro, p_Args)
    End Function

    Private Shared Function Pays(ByVal ParamArray p_Lignes()() As Object) As DataSet
        Dim l_ds As New DataSet
        Dim l_Table As DataTable = l_ds.Tables.Add("crmp_pays")
        l_Table.Columns.Add("id_pays", GetType(Integer))
        l_Table.Columns.Add("lib_pays", GetType(String))
        l_Table.PrimaryKey = {l_Table.Columns(0)}
        For Each l_Ligne In p_Lignes
            l_Table.Rows.Add(l_Ligne)
        Next
        l_ds.AcceptChanges()
        Return l_ds
    End Function

    <Fact>
    Public Sub TableBroughtToTheOtherBaseKeepsOnlyTheDifferencesToWrite()
        ' Copy_DataTableFromClient_ToCRM / Copy_DataTableFromCRM_ToClient: the destination becomes the
        ' source; its data adapter then writes the added, changed and deleted rows, and no other.
        Dim l_Source As DataSet = Pays({1, "France"}, {2, "Belgique"}, {4, "Italie"})
        Dim l_Destination As DataSet = Pays({1, "France"}, {2, "Belgie"}, {3, "Suisse"})

        Assert.True(CBool(Appeler(Synchro(), "MAJ_TableCRM", l_Source, l_Destination)))

        Dim l_Table As DataTable = l_Destination.Tables(0)
        Assert.Equal(DataRowState.Unchanged, l_Table.Rows.Find(1).RowState)
        Assert.Equal(DataRowState.Modified, l_Table.Rows.Find(2).RowState)
        Assert.Equal("Belgique", l_Table.Rows.Find(2)("lib_pays"))
        Assert.Equal(DataRowState.Added, l_Table.Rows.Find(4).RowState)
        Dim l_Supprimees As DataRow() = l_Table.Select("", "", DataViewRowState.Deleted)
        Assert.Equal(3, CInt(l_Supprimees.Single()("id_pays", DataRowVersion.Original)))

        ' A destination that has no table is refused, not filled.
        Assert.False(CBool(Appeler(Synchro(), "MAJ_TableCRM", l_Source, New DataSet)))
    End Sub

    <Fact>
    Public Sub SessionProgressReachesTheScreensWithItsPercentAndText()
        ' The screens (003's synchro, 001/009 progress windows) subscribe to ev_RafraichirFenetreProgression
        ' and read PourcentageProgression and EtatProgression.
        Dim l_Synchro As claAppSynchroCRM = Synchro()
        Dim l_Etapes As New List(Of Integer)
        AddHandler l_Synchro.ev_RafraichirFenetreProgression, Sub(sender As Object, ByRef e As ProcessingStepEventArgs) l_Etapes.Add(e.StepValue)

        Appeler(l_Synchro, "riseProgress", 48, "Registre")
        Assert.Equal(48, l_Synchro.PourcentageProgression)
        Appeler(l_Synchro, "riseProgress", 140, "Fin de session")

        Assert.Equal(New Integer() {48, 100}, l_Etapes.ToArray())
        Assert.Equal(100, l_Synchro.PourcentageProgression)
        Assert.Equal("Fin de session", l_Synchro.EtatProgression)
    End Sub

    <Fact>
    Public Sub TheServerFallbackLoginIsReadFromTheSettings()
        ' No server answers: the configured login fails, then both fallback accounts of the part's
        ' settings, and the last one tried stays on the base.
        Dim l_Synchro As claAppSynchroCRM = Synchro()
        Dim l_Base As New ReflexClient.DataLayer.claDataBaseServeur With {.Srv_Host = "localhost", .Srv_DataBaseName = "ReflexServeur",
                                                                          .Srv_Login = "reflex", .Srv_Password = "reflex", .Srv_Connection_TimeOut = 1}
        GetType(claAppSynchroCRM).GetField("m_oReflexDbServeur", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(l_Synchro, l_Base)
        GetType(claAppRoot).GetField("_oBag", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(l_Synchro, New claBag(False))

        AvecReglages(GetType(claAppSynchroCRM), Sub() Assert.False(CBool(Appeler(l_Synchro, "Connecter_Serveur"))),
                     "ServerFallbackUserId", "sa_essai", "ServerFallbackPassword2", "secret_secours")

        Assert.Equal({"sa_essai", "secret_secours"}, {l_Base.Srv_Login, l_Base.Srv_Password})
    End Sub

End Class
