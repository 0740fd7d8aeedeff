Option Explicit On
Option Strict On

Imports ReflexClient.Common.dsModif0
Imports ReflexClient.DataLayer

Partial Public Class claAppSynchroCRM
    Inherits claAppRoot


    ''' <summary>
    ''' Collects the id_modif of each row azb keeps instead of deleting, which happens only when asf
    ''' is True.
    ''' </summary>
    Private ars As ArrayList
    ''' <summary>
    ''' Set by azb after a contact modification has been replayed and written back with
    ''' Write_Change_Modif.
    ''' </summary>
    Dim asc As Boolean
    ''' <summary>
    ''' When True, azb replays the modification and writes its history; when False it only deletes
    ''' the row.
    ''' </summary>
    Dim asf As Boolean

    ' Fonction de traitement d'une ligne de la table crms_modif
    Private Function azb(ByRef modif As crms_modifRow) As Boolean

        ' Two remembered answers, one per rejection reason below. As a Static local of an instance
        ' method it lasts as long as this object, so once azd sets an entry to True, later rows
        ' with that reason are logged without asking. Each rejection ends either with False, which
        ' stops the caller, or with the row deleted and True.
        Static reponsesEnregistrees(1) As Boolean
        Dim message As String

        If asa Then
            message = "Modification " & modif.id_modif & " rejetée car on ne synchronise pas les contacts du CRM."
            If Not azd(message, reponsesEnregistrees(0)) Then Return False
            modif.Delete() : Return True
        End If

        If Not asd Then
            message = "Modification " & modif.id_modif & " rejetée car on ne synchronise pas les contacts 'internes'."
            If Not azd(message, reponsesEnregistrees(1)) Then Return False
            modif.Delete() : Return True
        End If

        If Not ase Then
            _ErrorMsg = "La modif " & modif.id_modif & " est une modif de contact créée pendant la synchro en cours : elle est rejetée."
            f_AffMsg(_ErrorMsg, MsgBoxStyle.Critical, "ea1530de91f70ef8811622907a79a9a7425d33c1bd88b9365d88b56be6d4cd8")
            ' Any answer other than Yes leaves the row in place and stops processing.
            If f_AffQuestion("Voulez vous la rejeter ?", MsgBoxStyle.YesNo Or MsgBoxStyle.Question, "") <> MsgBoxResult.Yes Then Return False

            ' 253 is the same column code Write_Change_Modif writes into its history row.
            modif.id_colonne = 253

            ' Table 1 must pass the company-code check, here with an empty code, before its meta
            ' records are loaded.
            If modif.id_table = 1 Then
                If Not ControleEtGenereCodeSociete("") Then Return False
            End If

            ' A False here comes from a failed fill in Load_Meta_Table; the message below then
            ' replaces the one it set.
            If Not Load_Meta_Table(modif.id_table) Then
                _ErrorMsg = "La table de la modif " & modif.id_modif & " n'est pas prise en charge par cette synchronisation. Modif ignorée."
                Return False
            End If

            If ase Then
                If Not SynchroniseSelonType(modif.id_table, modif.id_cle_table, CInt(modif.id_modif)) Then Return False
            Else
                ' Replays the item, writes a 253 history row and raises asc; any failing step
                ' stops with False and keeps the row.
                If Not azn(modif.id_table) Then Return False
                If Not bSynchronize_One_Document_Reference_SensGCV_CRM(modif.id_table, modif.id_cle_table, modif.id_colonne, m_oReflexDbServeur.Id_Session, CInt(modif.id_modif)) Then Return False
                If Not Write_Change_Modif(modif.id_table, modif.id_cle_table, CInt(modif.id_modif)) Then Return False
                asc = True
            End If

            modif.Delete() : Return True
        End If

        ' Column 1 of table 1 carries the company code; a null value is checked as an empty code.
        If modif.id_table = 1 AndAlso modif.id_colonne = 1 Then
            If modif.Isval_textNull Then
                If Not ControleEtGenereCodeSociete("") Then Return False
            Else
                If Not ControleEtGenereCodeSociete(modif.val_text) Then Return False
            End If
        End If

        ' azt gets True here, whereas ayz passes False.
        If Not azt(modif.id_table, modif.id_cle_table, modif.id_colonne, True) Then Return False

        If asf Then
            If Not bSynchronize_One_Document_Reference_SensGCV_CRM(modif.id_table, modif.id_cle_table, modif.id_colonne, m_oReflexDbServeur.Id_Session, CInt(modif.id_modif)) Then Return False
            ' Its return value is not checked, so a failed history write still lets the id be
            ' recorded in ars.
            Write_Change_For_Attributes(modif)
            ars.Add(modif.id_modif)
        Else
            ' Delete marks the row deleted in its table, or drops it at once if it was never
            ' saved.
            modif.Delete()
        End If

        Return True

    End Function


    ' Sauvegarde d'une remarque de synchronisation
    ' enregistrerSansQuestion : paramètre indiquant si la réponse doit être enregistrée de manière inconditionnelle.
    Private Function azd(ByVal remarque As String, ByRef enregistrerSansQuestion As Boolean) As Boolean

        ' Records a synchronization remark for the caller. Only a super user outside batch mode
        ' may continue: others see the message, _ErrorMsg gets the remark and False stops the
        ' caller. If the caller's remembered flag is already True, the remark is logged with
        ' AddMsg and True returned without asking. Otherwise the dialog decides: Cancel logs it
        ' this time only, Abort logs it and sets the flag through ByRef so later remarks of that
        ' kind skip the dialog, and any other result fails with the remark as error.
        Dim reponse As CalreVo.Kernel.eMsgBoxResult
        Dim question As String

        If Not _oBag.UserInfo.SuperUser OrElse _oBag.GlobalInfo.ModeBatch Then
            f_AffMsg(remarque, MsgBoxStyle.Critical, "a261ce87c956bc2a8042a9fbb1a3ca01b4a35cc292428fc928e933ef4b89ccf4")
            _ErrorMsg = remarque
            Return False
        End If

        If enregistrerSansQuestion Then
            AddMsg(remarque)
            _ErrorMsg = ""
            Return True
        End If

        question = remarque & " Voulez-vous annuler la synchronisation. ?"
        reponse = CalreVo.Kernel.frmMsgBox.ShowMsg(question, "", "Synchronisation du contact CRM", "Impossible de saisir ?", "On poursuit la synchronisation, et la remarque sera à saisir à la fin de la synchro.", CalreVo.Kernel.eMsgBoxIcon.ShowError, "Modif Contact CRM")

        Select Case reponse
            Case CalreVo.Kernel.eMsgBoxResult.Cancel
                question &= vbCrLf & vbCrLf & "(SuperUser seulement) choisissez 'Non' pour 'forcer' la mise en table."
                AddMsg(question)
                _ErrorMsg = ""
                Return True

            Case CalreVo.Kernel.eMsgBoxResult.Abort
                question &= vbCrLf & vbCrLf & "(SuperUser seulement) choisissez 'Non' pour 'forcer' la mise en table."
                AddMsg(question)
                _ErrorMsg = ""
                enregistrerSansQuestion = True
                Return True
        End Select

        _ErrorMsg = remarque
        Return False

    End Function

End Class
