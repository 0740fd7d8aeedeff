' Abstract base that captures the shared bag and the environment and user ids at construction,
' then offers helpers to derived classes. It has a question prompt that writes to the journal
' instead of asking in batch mode, an XML dump of a dataset, and audit stamping of created or
' modified rows. It can also add a computed icon column to a dataset's first table. The error
' message starts empty and f_Raz_indicateurs resets it; derived code sets it and callers read it
' through ErrorMsg.
Imports ReflexClient.Common

Public MustInherit Class claAppRoot

#Region "Propriétés privées"
  Protected _oBag As claBag
  Protected _ErrorMsg As String
  Protected _Id_env As Integer
  Protected _Id_user As Integer
#End Region

#Region "Constructeurs"

  Public Sub New(ByVal p_oBag As claBag)
    _oBag = p_oBag
    _ErrorMsg = ""
    ' The ids are copied once here, so later changes to the bag's user info do not reach this
    ' object.
    _Id_env = p_oBag.UserInfo.Id_Env
    _Id_user = p_oBag.UserInfo.Id_User
  End Sub
#End Region

#Region "Propriétés publiques"

  Public ReadOnly Property ErrorMsg() As String
    Get
      Return _ErrorMsg
    End Get
  End Property

#End Region

#Region "Fonctions privées"

  Protected Sub f_Raz_indicateurs()
    _ErrorMsg = ""
  End Sub


  Protected Function f_AffQuestion(ByVal p_msg As String, ByVal p_style As Microsoft.VisualBasic.MsgBoxStyle, ByVal p_title As String) As MsgBoxResult

    If _oBag.GlobalInfo.ModeBatch = False Then
      Return MsgBox(p_msg, p_style, p_title)
    Else
      _oBag.Batch.Journal.AjouterInfo(p_msg)
      ' In batch mode no question is asked and Abort is returned, so callers must treat Abort as
      ' the non-interactive answer.
      Return MsgBoxResult.Abort
    End If

  End Function

  ''' <summary>
  ''' Dumper un dataset  , afin de contrôle synchro uniquement
  ''' </summary>
  Protected Function f_Dump_Dataset(ByVal ds As DataSet, ByVal p_Name As String) As String

    Dim nomDump As String = p_Name
    Dim rtn As String

    'Effacer les tous les dumps précédent de ce dataset
    Dim filePaths As String() = System.IO.Directory.GetFiles(
        CalreVo.Kernel.claXmlIniManager.Get_UserAppData_Path,
        nomDump & "*.xml",
        System.IO.SearchOption.AllDirectories)

    ' Every file in the user app data folder and its subfolders whose name starts with the dump
    ' name is deleted first, which also covers other datasets sharing that prefix.
    For i = 0 To filePaths.Length - 1

      CalreVo.Kernel.FileTools.Delete_Permanently(filePaths(i))

    Next

    ' A name of "Devis" gives Devis_Dump_ followed by the current timestamp and .xml.
    rtn = System.IO.Path.Combine(CalreVo.Kernel.claXmlIniManager.Get_UserAppData_Path, nomDump & "_Dump_" & CalreVo.Kernel.DateTimeTools.NowToFileNameString & ".xml")

    Try
      ds.WriteXml(rtn)
    Catch ex As Exception
      ' A write failure is not thrown; its text is appended to the path, so the returned string is
      ' then not a usable path.
      rtn &= " Impossible d'écrire le fichier " & ex.Message
    End Try

    Return rtn

  End Function


  ''' <summary>
  ''' Marquer la date de création et de maj
  ''' </summary>
  Protected Sub f_Set_tracabilite_datarow_ADD(ByVal p_Row As DataRow)
    ' One timestamp is used for creation, modification and sync, so all three are equal on a new
    ' row.
    Dim dt_MAJ As Date = CalreVo.Kernel.DateTimeTools.NowInSeconds()

    'auteur_creation
    p_Row(dicColSaveFile.kC_Id_user_creat) = _Id_user

    'auteur_modif
    p_Row(dicColSaveFile.kC_Id_user_modif) = _Id_user

    'date_creation
    p_Row(dicColSaveFile.kC_Date_creat) = dt_MAJ
    'date_modif
    p_Row(dicColSaveFile.kC_Date_modif) = dt_MAJ
    'date_synchro
    p_Row(dicColSaveFile.kC_Date_synchro) = dt_MAJ

  End Sub


  ''' <summary>
  ''' Marquer la date et l'auteur de la modification
  ''' </summary>
  Protected Sub f_Set_tracabilite_datarow_UPDATE(ByVal p_Row As DataRow)
    ' Creation author and date are left as they were.
    Dim dt_MAJ As Date = CalreVo.Kernel.DateTimeTools.NowInSeconds()

    'auteur_modif
    p_Row(dicColSaveFile.kC_Id_user_modif) = _Id_user

    'date_modif
    p_Row(dicColSaveFile.kC_Date_modif) = dt_MAJ
    'date_synchro
    p_Row(dicColSaveFile.kC_Date_synchro) = dt_MAJ

  End Sub


  ''' <summary>
  ''' Ajouter la colonne pour affichage des icone dans le dgv
  ''' </summary>
  Protected Overridable Sub f_Ajouter_colonne_icone_ligne(ByVal ds As DataSet)

    ' A null dataset or one with no tables is left unchanged, and only the first table is handled.
    If Not ds Is Nothing Then

      If ds.Tables.Count > 0 Then

        'Déjà ajouté?

        If Not ds.Tables(0).Columns.Contains(dicCol.kCol_ColIconesEtats) Then

          Dim tNewColumn As New DataColumn(dicCol.kCol_ColIconesEtats, Type.GetType(dicTypeColonneTable.dic_Texte))
          ' In both branches the expression is set only when DateDevis_CalreVo and Date_Devis both
          ' exist, so in every case the result does not depend on Devis_CalreVo; otherwise the
          ' column is plain text with no expression.
          If ds.Tables(0).Columns.Contains(dicCol.Devis_CalreVo) Then
            If ds.Tables(0).Columns.Contains(dicCol.DateDevis_CalreVo) Then

              If ds.Tables(0).Columns.Contains(dicCol.Date_Devis) Then

                tNewColumn.Expression = dicColSaveFile.kC_String_Icone_Etat & "+" &
                                      dicColSaveFile.kC_String_Vide_Etat

                GoTo Continuer

              End If

            End If

          End If

          If ds.Tables(0).Columns.Contains(dicCol.DateDevis_CalreVo) Then

            If ds.Tables(0).Columns.Contains(dicCol.Date_Devis) Then

              tNewColumn.Expression = dicColSaveFile.kC_String_Icone_Etat & "+" &
                                          dicColSaveFile.kC_String_Vide_Etat

            End If

          End If

Continuer:
          ' Both branches end here, and the Contains check above keeps repeated calls from adding
          ' the column twice.
          ds.Tables(0).Columns.Add(tNewColumn)

        End If

      End If

    End If

  End Sub

#End Region

End Class
