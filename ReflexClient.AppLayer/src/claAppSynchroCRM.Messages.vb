Imports System.Data.SqlClient
Imports VB = Microsoft.VisualBasic
Imports ReflexClient.DataLayer
Imports ReflexClient.AppLayer.basMeta
Imports ReflexClient.Common

Partial Public Class claAppSynchroCRM
    Inherits claAppRoot
#Region "Properties"
    'SuiviAvancement
    Private m_currentActionCodeProgress As String
    ''' <summary>
    ''' Step index of the last riseProgress call; every later progress event sends it again.
    ''' </summary>
    Private m_currentStepIndexProgress As Integer
    Private m_currentActionMessageProgress As String
    ''' <summary>
    ''' When True, ModifyKpiServer appends the local machine name to the KPI server value.
    ''' </summary>
    Private m_connexionMultiCountries As Boolean
    Private m_machineKPIServer As String
    ''' <summary>
    ''' These three texts are built by AddMsgError, AddMsg and AddMsgSuppress, with one line added
    ''' per call.
    ''' </summary>
    Private m_errorContent As String = ""
    Private m_messageContactLinkedToSVS As String = ""
    Private m_suppressContent As String = ""
#End Region
#Region "fonctions privees"
    ''' <summary>
    ''' Appends a copy of each row of the first table of dtRelationTemp to the first table of
    ''' relationTotal, matching columns by name. A missing dataset or table, or an empty target
    ''' table, returns False with _ErrorMsg set. An empty source returns True without any change.
    ''' </summary>
    Private Function Fct_MergeRelation(ByVal dtRelationTemp As DataSet, ByVal relationTotal As DataSet) As Boolean
        Fct_MergeRelation = False
        If dtRelationTemp Is Nothing Then
            _ErrorMsg = "Informations manquantes"
            Exit Function
        End If
        If relationTotal Is Nothing Then
            _ErrorMsg = "Informations manquantes"
            Exit Function
        End If
        If dtRelationTemp.Tables.Count = 0 Then
            _ErrorMsg = "Table de donnée manquante"
            Exit Function
        End If
        Dim dt As DataTable = dtRelationTemp.Tables(0)
        If relationTotal.Tables.Count = 0 Then
            _ErrorMsg = "Table de donnée manquante"
            Exit Function
        End If
        Dim dtAll As DataTable = relationTotal.Tables(0)
        If dt.Rows.Count = 0 Then
            Return True
        End If
        If dtAll.Rows.Count = 0 Then
            _ErrorMsg = "Table de donnée manquante"
            Exit Function
        End If
        Dim dr As DataRow, dc As DataColumn
        Dim dr2 As DataRow
        For Each dr In dt.Rows
            dr2 = dtAll.NewRow()
            ' Every source column must exist in the target table, or the lookup by name throws.
            ' Target columns absent from the source keep their default values.
            For Each dc In dt.Columns
                dr2.Item(dc.ColumnName) = dr.Item(dc.ColumnName)
            Next
            ' The copies are new rows, so they are in the Added state.
            dtAll.Rows.Add(dr2)
        Next
        Return True
    End Function
    ''' <summary>
    ''' For example, "SRV" stays "SRV", or in multi-country mode becomes "SRV\" followed by the
    ''' machine name.
    ''' </summary>
    Private Sub ModifyKpiServer(ByVal val As String)
        m_machineKPIServer = val
        If Not m_connexionMultiCountries Then
            Exit Sub
        End If
        m_machineKPIServer &= "\" & Environment.MachineName
    End Sub
    ''' <summary>
    ''' Lines are joined with CRLF and no leading separator: adding "a" then "b" gives "a", CRLF,
    ''' "b".
    ''' </summary>
    Private Sub AddMsg(ByVal val As String)
        If m_messageContactLinkedToSVS.Length > 0 Then
            m_messageContactLinkedToSVS &= vbCrLf & val
        Else
            m_messageContactLinkedToSVS &= val
        End If
    End Sub
    Private Sub AddMsgError(ByVal val As String)
        If m_errorContent.Length > 0 Then
            m_errorContent &= vbCrLf & val
        Else
            m_errorContent &= val
        End If
    End Sub
    Private Sub AddMsgSuppress(ByVal val As String)
        If m_suppressContent.Length > 0 Then
            m_suppressContent &= vbCrLf & val
        Else
            m_suppressContent &= val
        End If
    End Sub
    ''' <summary>
    ''' renvoi un message d'erreur
    ''' </summary>
    ''' <param name="p_msg">le message</param>
    ''' <param name="p_style">le style</param>
    ''' <param name="p_title">le titre du message</param>
    Protected Sub f_AffMsg(ByVal p_msg As String, ByVal p_style As MsgBoxStyle, ByVal p_title As String)
        ' A blank message is replaced by the current stack trace, so a trace entry always has
        ' content.
        If String.IsNullOrWhiteSpace(p_msg) Then
            p_msg = CalreVo.Kernel.SystemTools.GetStacktrace(False, True)
        End If
        _ErrorMsg = p_msg
        _oBag.AddTrace(p_msg, 1)
        ' In batch mode the message goes to the batch journal instead of a modal box, so no user
        ' input is awaited.
        If _oBag.GlobalInfo.ModeBatch Then
            _oBag.Batch.Journal.AjouterInfo(p_msg)
        Else
            MsgBox(p_msg, p_style, p_title)
        End If
    End Sub
    ''' <summary>
    ''' Values above 100 are clamped to 100, while negative values pass unchanged. The action
    ''' message is cleared before the refresh event is raised.
    ''' </summary>
    Private Sub riseProgress(ByVal i As Integer, ByVal txt As String)
        If i > 100 Then
            i = 100
        End If
        m_currentStepIndexProgress = i
        m_currentActionCodeProgress = txt
        m_currentActionMessageProgress = ""
        m_PourcentageProgression = i
        m_EtatProgression = txt
        RaiseEvent ev_RafraichirFenetreProgression(Me, New ProcessingStepEventArgs(m_currentStepIndexProgress, m_currentActionCodeProgress, m_currentActionMessageProgress))
    End Sub
    ''' <summary>
    ''' Changes only the action text; the step index and the count message stay as they were.
    ''' </summary>
    Private Sub ChangeActionCodeProgress(ByVal txt As String)
        m_currentActionCodeProgress = txt
        m_EtatProgression = txt
        RaiseEvent ev_RafraichirFenetreProgression(Me, New ProcessingStepEventArgs(m_currentStepIndexProgress, m_currentActionCodeProgress, m_currentActionMessageProgress))
    End Sub
    ''' <summary>
    ''' notifie de la progression
    ''' </summary>
    ''' <param name="p_i">l'index de l'action</param>
    ''' <param name="p_tot">le total d'action</param>
    Private Sub f_SetProgress(ByVal p_i As Integer, ByVal p_tot As Integer)
        ' Thins out refresh events on long runs. With p_tot of 150 the interval is 10, so events
        ' fire at p_i 0, 10, 20 and so on; with p_tot below 20 every call fires.
        Dim intervalle As Short = 1
        If p_tot < 20 Then
            intervalle = 1
        ElseIf p_tot < 100 Then
            intervalle = 5
        ElseIf p_tot < 200 Then
            intervalle = 10
        Else
            intervalle = 20
        End If
        If p_i Mod intervalle = 0 Then
            m_currentActionMessageProgress = p_i & "" & p_tot
            RaiseEvent ev_RafraichirFenetreProgression(Me, New ProcessingStepEventArgs(m_currentStepIndexProgress, m_currentActionCodeProgress, m_currentActionMessageProgress))
        End If
    End Sub
#End Region

End Class
