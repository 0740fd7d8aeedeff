Option Strict On
Option Explicit On

Imports ClosedXML.Excel
Imports ReflexClient.AppLayer.claAppTable
Imports ReflexClient.Common
Imports ReflexClient.DataLayer

Partial Public MustInherit Class claAppCubeAbstract
    Inherits claAppRoot

    ''' <summary>
    ''' The user is asked for a reference date, then a fixed series of scalar queries against
    ''' cub_LiveCube is run through Debug_SQL_Show with that date. The returned report joins each
    ''' query with its result, three queries per block, separated by rules. Empty input keeps
    ''' today's date; unparsable input returns "Invalid Date" and runs no query.
    ''' </summary>
    Public Function Debug_SQL_Test_Variables() As String
        Dim sRet = ""
        ' The separator is 30 underscores followed by CRLF.
        Dim sSep = StrDup(30, "_") & vbCrLf
        Dim stDatedef As Date = Now.Date
        ' InputBox returns an empty string when cancelled, so cancelling behaves like accepting
        ' today's date.
        Dim sDate = InputBox("Quel est la date de reference pour les évènements", "Date References", Now.Date.ToString(""))
        If sDate.Length > 0 Then
            ' IsDate and CDate parse by the current culture, so the same typed text can be valid
            ' on one machine and invalid on another.
            If IsDate(sDate) Then
                stDatedef = CDate(sDate)
            Else
                Return "Invalid Date"
            End If
        End If

        ' This value is set on the shared extractor before any query runs, so every query sees it,
        ' and it stays set after the method returns.
        Me._oDataExtractor.DateFactory.Exercice_Mois = 4
        ' Each call adds one line of the form query, " => ", scalar result, CRLF.
        sRet &= Debug_SQL_Show("select id_Exercice_Periode,Exercice_Debut,Exercice_Fin from cub_LiveCube where id_Exercice_Periode=20203", stDatedef)
        sRet &= Debug_SQL_Show("select id_Exercice_Periode,Exercice_Debut,Exercice_Fin from cub_LiveCube where id_Exercice_Periode=2021301", stDatedef)
        sRet &= Debug_SQL_Show("select id_Exercice_Periode,Exercice_Debut,Exercice_Fin from cub_LiveCube where id_Exercice_Periode=202004", stDatedef)
        sRet &= sSep
        sRet &= Debug_SQL_Show("select id_Exercice_Periode,Exercice_Debut,Exercice_Fin from cub_LiveCube where id_Exercice_Periode=202103", stDatedef)
        sRet &= Debug_SQL_Show("select id_Exercice_Periode,Exercice_Debut,Exercice_Fin from cub_LiveCube where id_Exercice_Periode=202003", stDatedef)
        sRet &= Debug_SQL_Show("select id_Exercice_Periode,Exercice_Debut,Exercice_Fin from cub_LiveCube where id_Exercice_Periode=202005", stDatedef)
        sRet &= sSep
        sRet &= Debug_SQL_Show("select id_Exercice_Periode,Exercice_Debut,Exercice_Fin from cub_LiveCube where id_Exercice_Periode=202002", stDatedef)
        sRet &= Debug_SQL_Show("select id_Exercice_Periode,Exercice_Debut,Exercice_Fin from cub_LiveCube where id_Exercice_Periode=202103", stDatedef)
        sRet &= Debug_SQL_Show("select id_Exercice_Periode,Exercice_Debut,Exercice_Fin from cub_LiveCube where id_Exercice_Periode=202001", stDatedef)
        sRet &= sSep
        sRet &= Debug_SQL_Show("select id_Exercice_Periode,Exercice_Debut,Exercice_Fin from cub_LiveCube where id_Exercice_Periode=20212", stDatedef)
        sRet &= Debug_SQL_Show("select id_Exercice_Periode,Exercice_Debut,Exercice_Fin from cub_LiveCube where id_Exercice_Periode=20201", stDatedef)
        sRet &= Debug_SQL_Show("select id_Exercice_Periode,Exercice_Debut,Exercice_Fin from cub_LiveCube where id_Exercice_Periode=202003", stDatedef)
        sRet &= sSep
        sRet &= Debug_SQL_Show("select id_Exercice_Periode,Exercice_Debut,Exercice_Fin from cub_LiveCube where id_Exercice_Periode=2020212", stDatedef)
        sRet &= Debug_SQL_Show("select id_Exercice_Periode,Exercice_Debut,Exercice_Fin from cub_LiveCube where id_Exercice_Periode=2021301", stDatedef)
        sRet &= Debug_SQL_Show("select id_Exercice_Periode,Exercice_Debut,Exercice_Fin from cub_LiveCube where id_Exercice_Periode=2020201", stDatedef)
        sRet &= sSep
        sRet &= Debug_SQL_Show("select id_Exercice_Periode,Exercice_Debut,Exercice_Fin from cub_LiveCube where id_Exercice_Periode=20201770", stDatedef)
        sRet &= Debug_SQL_Show("select id_Exercice_Periode,Exercice_Debut,Exercice_Fin from cub_LiveCube where id_Exercice_Periode=2022101", stDatedef)
        sRet &= Debug_SQL_Show("select id_Exercice_Periode,Exercice_Debut,Exercice_Fin from cub_LiveCube where id_Exercice_Periode=20213", stDatedef)
        sRet &= sSep
        sRet &= Debug_SQL_Show("select id_Exercice_Periode,Exercice_Debut,Exercice_Fin from cub_LiveCube where id_Exercice_Periode=20202", stDatedef)
        sRet &= Debug_SQL_Show("select id_Exercice_Periode,Exercice_Debut,Exercice_Fin from cub_LiveCube where id_Exercice_Periode=2019", stDatedef)
        sRet &= Debug_SQL_Show("select id_Exercice_Periode,Exercice_Debut,Exercice_Fin from cub_LiveCube where id_Exercice_Periode=2020", stDatedef)
        sRet &= sSep
        sRet &= Debug_SQL_Show("select id_Exercice_Periode,Exercice_Debut,Exercice_Fin from cub_LiveCube where id_Exercice_Periode=2021", stDatedef)
        sRet &= Debug_SQL_Show("select id_Exercice_Periode,Exercice_Debut,Exercice_Fin from cub_LiveCube where id_Exercice_Periode=2022", stDatedef)
        sRet &= Debug_SQL_Show("select id_Exercice_Periode,Exercice_Debut,Exercice_Fin from cub_LiveCube where id_Exercice_Periode=2023", stDatedef)
        sRet &= sSep
        sRet &= Debug_SQL_Show("select id_Exercice_Periode,Exercice_Debut,Exercice_Fin from cub_LiveCube where id_Exercice_Periode=2024301", stDatedef)
        ' From here some queries filter on Exercice_Zone_Periode or id_Exercice_Source as text
        ' values and not on id_Exercice_Periode.
        sRet &= Debug_SQL_Show("select id_Exercice_Periode,Exercice_Debut,Exercice_Fin from cub_LiveCube where Exercice_Zone_Periode='20233'", stDatedef)
        sRet &= Debug_SQL_Show("select id_Exercice_Periode,Exercice_Debut,Exercice_Fin from cub_LiveCube where id_Exercice_Source='20232' AND Exercice_Zone_Periode='2023'", stDatedef)
        sRet &= sSep
        sRet &= Debug_SQL_Show("select id_Exercice_Periode,Exercice_Debut,Exercice_Fin from cub_LiveCube where id_Exercice_Source='20232' AND Exercice_Zone_Periode='2024'", stDatedef)
        sRet &= Debug_SQL_Show("select id_Exercice_Periode,Exercice_Debut,Exercice_Fin from cub_LiveCube where id_Exercice_Source='20242' AND Exercice_Zone_Periode='2023'", stDatedef)
        sRet &= Debug_SQL_Show("select id_Exercice_Periode,Exercice_Debut,Exercice_Fin from cub_LiveCube where id_Exercice_Periode=20233", stDatedef)
        sRet &= sSep
        sRet &= Debug_SQL_Show("select id_Exercice_Periode,Exercice_Debut,Exercice_Fin from cub_LiveCube where id_Exercice_Periode=20241", stDatedef)
        sRet &= Debug_SQL_Show("select id_Exercice_Periode,Exercice_Debut,Exercice_Fin from cub_LiveCube where id_Exercice_Periode=2023301", stDatedef)
        sRet &= Debug_SQL_Show("select id_Exercice_Periode,Exercice_Debut,Exercice_Fin from cub_LiveCube where id_Exercice_Periode=2202", stDatedef)
        sRet &= sSep
        sRet &= Debug_SQL_Show("select id_Exercice_Periode,Exercice_Debut,Exercice_Fin from cub_LiveCube where id_Exercice_Periode=2201", stDatedef)
        sRet &= Debug_SQL_Show("select id_Exercice_Periode,Exercice_Debut,Exercice_Fin from cub_LiveCube where id_Exercice_Periode=2402", stDatedef)
        sRet &= Debug_SQL_Show("select id_Exercice_Periode,Exercice_Debut,Exercice_Fin from cub_LiveCube where id_Exercice_Periode=2401", stDatedef)
        sRet &= sSep
        sRet &= Debug_SQL_Show("select id_Exercice_Periode,Exercice_Debut,Exercice_Fin from cub_LiveCube where id_Exercice_Periode=2203", stDatedef)
        sRet &= Debug_SQL_Show("select id_Exercice_Periode,Exercice_Debut,Exercice_Fin from cub_LiveCube where id_Exercice_Periode=2204", stDatedef)
        sRet &= Debug_SQL_Show("select id_Exercice_Periode,Exercice_Debut,Exercice_Fin from cub_LiveCube where id_Exercice_Periode=2403", stDatedef)
        sRet &= sSep
        sRet &= Debug_SQL_Show("select id_Exercice_Periode,Exercice_Debut,Exercice_Fin from cub_LiveCube where id_Exercice_Periode=2302", stDatedef)
        ' Empty query strings add nothing to the report, so these blocks shrink to their
        ' separators.
        sRet &= Debug_SQL_Show("", stDatedef)
        sRet &= Debug_SQL_Show("", stDatedef)
        sRet &= sSep
        sRet &= Debug_SQL_Show("", stDatedef)
        sRet &= Debug_SQL_Show("", stDatedef)
        sRet &= Debug_SQL_Show("", stDatedef)
        sRet &= sSep
        sRet &= Debug_SQL_Show("", stDatedef)
        sRet &= Debug_SQL_Show("", stDatedef)
        sRet &= Debug_SQL_Show("", stDatedef)
        sRet &= sSep
        sRet &= Debug_SQL_Show("", stDatedef)
        sRet &= Debug_SQL_Show("", stDatedef)
        sRet &= Debug_SQL_Show("", stDatedef)
        ' Every empty call is still made, but Debug_SQL_Show returns before touching the
        ' extractor.
        sRet &= Debug_SQL_Show("", stDatedef)
        sRet &= Debug_SQL_Show("", stDatedef)
        sRet &= Debug_SQL_Show("", stDatedef)
        sRet &= Debug_SQL_Show("", stDatedef)
        sRet &= Debug_SQL_Show("", stDatedef)
        sRet &= sSep
        sRet &= Debug_SQL_Show("", stDatedef)
        sRet &= Debug_SQL_Show("", stDatedef)
        ' This is the only non-empty query among the later blocks.
        sRet &= Debug_SQL_Show("select id_Exercice_Periode,Exercice_Debut,Exercice_Fin from cub_LiveCube where id_Exercice_Periode=20201", stDatedef)
        sRet &= Debug_SQL_Show("", stDatedef)
        sRet &= sSep
        sRet &= Debug_SQL_Show("", stDatedef)
        sRet &= Debug_SQL_Show("", stDatedef)
        sRet &= Debug_SQL_Show("", stDatedef)
        sRet &= Debug_SQL_Show("", stDatedef)
        sRet &= Debug_SQL_Show("", stDatedef)
        sRet &= Debug_SQL_Show("", stDatedef)
        ' The report is only returned; nothing is written to a file or to the error message.
        Return sRet
    End Function

    ''' <summary>Une ligne de test : la requête et son résultat à la date donnée (rien pour une requête vide).</summary>
    Private Function Debug_SQL_Show(ByVal p_SQL As String, ByVal p_Date As Date) As String
        ' Nothing or an empty string returns "" without executing anything.
        If String.IsNullOrEmpty(p_SQL) Then Return ""
        ' Convert.ToString yields an empty string for a Nothing result, so such a line ends with "
        ' => " and CRLF.
        Return p_SQL & " => " & Convert.ToString(_oDataExtractor.Debug_SQL_ExecuteScalar(p_SQL, p_Date)) & vbCrLf
    End Function

    '----------------------------------------------------------------------------------------------------------[ErrorMsg]

    Protected Sub f_Set_ErrorMsg(p_msg As String)
        ' The message is stored as the last error before tracing. In batch mode it is also added
        ' to the batch journal.
        _ErrorMsg = p_msg
        _oBag.AddTrace(p_msg, 1)
        If _oBag.GlobalInfo.ModeBatch Then
            _oBag.Batch.Journal.AjouterInfo(p_msg)
        End If
    End Sub

    '----------------------------------------------------------------------------------------------------------[Execution Events]
    Private _MessageJournal_session As String = ""          'message temporaire de la session

    ''' <summary>
    ''' Being a Structure, each assignment of sParametrePrileza copies the Actif flag and the
    ''' Libelle.
    ''' </summary>
    Public Structure sParametrePrileza
        Public Actif As Boolean
        Public Libelle As String
    End Structure

#If (1) Then    'Granularite Assist
    '-----------------------------------------------------------------------------------------------------------------------[Assistants des données de l'annexe]

    '-----------------------------------------------------------------------------------------------------------------------[Trace]
    'Defaut de conception, l'assistant signal les données manquante; connaître le type de donnee manquante doit etre une exception
    '+ annule l'execution du code en cours...
    Protected Sub f_Add_MessageJournal_Session(p_Msg As String)
        ' A line feed is inserted only between messages: "A" followed by "B" gives "A" & vbLf &
        ' "B", with no leading separator.
        If _MessageJournal_session.Length > 0 Then
            _MessageJournal_session &= vbLf & p_Msg
        Else
            _MessageJournal_session &= p_Msg
        End If
    End Sub


    'Trace la ligne du dataset, et celle de la base si c'est une table annexe
    Private Sub f_Tracer_Ligne_Annexe(p_Dataset As DataSet, p_TableName As String, p_LibelleElement As String)
        ' When p_TableName is a declared annex table, its database copy is loaded and dumped. The
        ' given dataset is then always dumped, and a localized message made of the table name, the
        ' element label and that dump is recorded through f_Set_ErrorMsg.
        Dim sMsg As String
        Dim oDs As New DataSet          'Dataset qui contient la table de l'annexe
        Dim oSchema As New claAppSchemaBase       'Infomration sur les metadatas du schema 
        ' The schema's table list is filled here, and the ContainsValue test below depends on it.
        oSchema.Init_TablesCube_Annexes()

        'Si c'est une annexe table
        If oSchema.Tables.ContainsValue(p_TableName) Then
            'Une table est déclarable seulement si elle est dans le schema
            Dim lreponse As Boolean = _oDataCube.Fill_Table(oDs, p_TableName, "", True)
            ' The database table is read with an empty filter, so the whole annex table is loaded
            ' for the dump.
            Dim s = f_Dump_Dataset(oDs, p_TableName + " -------Database----------")
        End If
        ' Only this dump of the passed dataset is embedded in the final message.
        Dim sDumpDatasheet = f_Dump_Dataset(p_Dataset, p_TableName + " -------DATASHEET----------")
        sMsg = Loc.GetText(Asy.IdRes, "", "", New String() {p_TableName})
        sMsg = sMsg & "" & p_LibelleElement
        sMsg = sMsg & "" & Loc.GetText(Asy.IdRes, "", "", New String() {sDumpDatasheet})
        ' Going through f_Set_ErrorMsg means the message also sets _ErrorMsg, is traced, and
        ' reaches the batch journal in batch mode.
        f_Set_ErrorMsg(sMsg)
    End Sub

    '-----------------------------------------------------------------------------------------------------------------------[TRACE]
    Public Delegate Sub RafraichirFenetreProgressionEventHandler()
#End If

End Class
