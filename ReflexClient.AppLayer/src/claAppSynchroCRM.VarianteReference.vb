Partial Public Class claAppSynchroCRM
    Inherits claAppRoot

    ''' <summary>
    ''' Flags shared by ayy, ayz, aza and azb, which read them to choose a rejection branch; ayy and
    ''' aza set asa to True.
    ''' </summary>
    Private asa As Boolean
    Private asb As Boolean
    Private asd As Boolean
    Private ase As Boolean

#Region "synchro from reference"

    ''' <summary>
    ''' Checks one crmx_reference row. When asd is True, rows with column 251, 252 or 253 are
    ''' accepted with nothing done, and column 250 goes through a remark. A row of a table refused
    ''' by azo also becomes a remark. Otherwise, on an ERP client base, Pas_Effectue_Synchro must
    ''' succeed; success sets asa, which sends later azb and aza calls into their first rejection
    ''' branch.
    ''' </summary>
    Private Function ayy(ByRef p_oRow As Common.dsReference0.crmx_referenceRow, ByVal p_oSchema As Common.claSchemaTable) As Boolean
        ' One remembered azd answer per remark kind: index 0 for column 250, index 1 for a table
        ' refused by azo.
        Static flagAddNotItem(1) As Boolean
        Dim sMsg As String
        If asb Then
            ' Only sets the text and carries on; if azo fails below, this text becomes the remark.
            _ErrorMsg = "Item of table " & p_oRow.id_table & " with primary key " & p_oRow.id_cle_table & " not in modif table"
        End If
        If asd And p_oRow.id_colonne = 250 Then
            sMsg = "Need to add database change of correspondance using : Id_table=" & p_oRow.id_table & " with primary key " & p_oRow.id_cle_table & " not in modif table"
            Dim flag = azd(sMsg, flagAddNotItem(0))

            If flag Then
                Return True
            Else
                Return False
            End If
        End If
        ' Codes 252 and 253 are those of the history rows written by Write_Change_Client and
        ' Write_Change_Modif, and 250 that of Write_Document_Body.
        If asd And (p_oRow.id_colonne = 251 OrElse p_oRow.id_colonne = 252 OrElse p_oRow.id_colonne = 253) Then
            Return True
        End If

        If Not azo(p_oRow.id_table) Then
            ' The remark reuses whatever _ErrorMsg holds at this point.
            sMsg = "" & _ErrorMsg
            Dim flag = azd(sMsg, flagAddNotItem(1))

            If flag Then
                Return True
            Else
                Return False
            End If

        End If

        If m_Flag_Base_Cliente_est_Base_ERP Then
            If Not Pas_Effectue_Synchro(p_oRow.id_table, p_oRow.id_cle_table, p_oRow.id_colonne, p_oRow.id_session, CInt(p_oRow.id_modif)) Then
                Return False
            End If
        End If

        asa = True

        Return True

    End Function

    ''' <summary>
    ''' Handles a reference row that matches no modification. Without asd it is only logged and
    ''' accepted; without ase it needs a remark through azd. Otherwise azt runs with False as last
    ''' argument and, on an ERP client base, Pas_Effectue_Synchro must succeed.
    ''' </summary>
    Private Function ayz(ByRef p_oRow As Common.dsReference0.crmx_referenceRow, ByVal p_oSchema As Common.claSchemaTable) As Boolean
        ' Only index 1 is used here.
        Static flagAddNotItem(1) As Boolean
        Dim sMsg As String
        If Not asd Then
            sMsg = "Item of table " & p_oRow.id_table & " with primary key " & p_oRow.id_cle_table & " and id_colonne = " & p_oRow.id_colonne & " not in __mc_modif table"
            AddMsg(sMsg)
            Return True

        End If

        If Not ase Then
            sMsg = "Header needed for item table in crmt_" & p_oRow.id_table & " with primary key " & p_oRow.id_cle_table & " and id_colonne = " & p_oRow.id_colonne & " not in __mc_modif table"
            Dim flag = azd(sMsg, flagAddNotItem(1))

            If flag Then
                Return True
            Else
                Return False
            End If

        End If

        If Not azt(p_oRow.id_table, p_oRow.id_cle_table, p_oRow.id_colonne, False) Then
            Return False
        End If

        If m_Flag_Base_Cliente_est_Base_ERP Then
            If Not Pas_Effectue_Synchro(p_oRow.id_table, p_oRow.id_cle_table, p_oRow.id_colonne, p_oRow.id_session, CInt(p_oRow.id_modif)) Then
                Return False
            End If
        End If

        Return True

    End Function

    ''' <summary>
    ''' Handles one crms_modif row. The checks on asa, asb, asd and ase, then a failed
    ''' Load_Meta_Table, each turn the row into a remark through azd with its own remembered answer;
    ''' accepting a remark deletes the row and returns True. A row that passes every check is
    ''' replayed, its attribute history written and the row deleted.
    ''' </summary>
    Private Function aza(ByRef p_oRow As Common.dsModif0.crms_modifRow, ByVal p_oSchema As Common.claSchemaTable) As Boolean

        Static flagAddNotItem(4) As Boolean
        Dim sMsg As String
        If asa Then
            sMsg = "crms_modif incorrect : new item id_table =" & p_oRow.id_modif & " but update_register don't exist in database"
            Dim flag = azd(sMsg, flagAddNotItem(0))

            If flag Then
                p_oRow.Delete()
                Return True
            Else
                Return False
            End If
        End If
        If asb Then
            sMsg = "header not reconize as modified with id_modif = " & p_oRow.id_modif & " but update_register don't exist in database"
            Dim flag = azd(sMsg, flagAddNotItem(1))

            If flag Then
                p_oRow.Delete()
                Return True
            Else
                Return False
            End If
        End If
        If Not asd Then
            sMsg = "Item of reference modif = " & p_oRow.id_modif & " but update_register don't exist in database"
            Dim flag = azd(sMsg, flagAddNotItem(2))

            If flag Then
                p_oRow.Delete()
                Return True
            Else
                Return False
            End If
        End If
        If ase Then
            ' The remark gives the table name, key and modification, followed by the first
            ' attribute history found for that key.
            sMsg = "" & String.Format("Header not found for table with id_table ={0} and id_key ={1} with Id_modif ={2}|", p_oSchema.Nom_Table, p_oRow.id_cle_table, p_oRow.id_modif)
            sMsg = sMsg & Environment.NewLine & Test_Create_Liste_Field_For_Attributes(p_oRow)
            Dim flag = azd(sMsg, flagAddNotItem(3))

            If flag Then
                p_oRow.Delete()
                Return True
            Else
                Return False
            End If
        End If
        ' Table 1 must pass the company-code check before its meta records are loaded.
        If p_oRow.id_table = 1 Then

            If Not ControleEtGenereCodeSociete("") Then
                Return False
            End If
        End If

        If Not Load_Meta_Table(p_oRow.id_table) Then
            sMsg = "" & p_oRow.id_modif & " but update_register don't exist in database"
            Dim flag = azd(sMsg, flagAddNotItem(4))

            If flag Then
                p_oRow.Delete()
                Return True
            Else
                Return False
            End If
        End If
        If ase Then
            If Not SynchroniseSelonType(p_oRow.id_table, p_oRow.id_cle_table, CInt(p_oRow.id_modif)) Then
                Return False
            End If
        Else
            If Not azn(p_oRow.id_table) Then
                Return False
            End If
            ' Setting asa here makes the block below run, and the value remains for the following
            ' calls, whose first check reads it.
            asa = True
        End If

        If asa Then
            If Not bSynchronize_One_Document_Reference_SensGCV_CRM(p_oRow.id_table, p_oRow.id_cle_table, p_oRow.id_colonne, m_oReflexDbServeur.Id_Session, CInt(p_oRow.id_modif)) Then
                Return False
            End If

            ' Result ignored, so a failed history write does not stop the row from being deleted.
            Write_Change_For_Attributes(p_oRow)
        End If

        p_oRow.Delete()

        Return True

    End Function

#End Region

End Class
