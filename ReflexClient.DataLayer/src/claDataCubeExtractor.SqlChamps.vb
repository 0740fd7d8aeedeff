Imports ReflexClient.Common

Partial Public Class claDataCubeExtractor
    Inherits claDataAccess

    Private XSD_RelSchema As dsCubeSchema
    Private dr_CubeInfo As dsCubeSchema.dtCubeInfoRow
    Private ListeCubeChampCubed As ArrayList
    Private ListeCubeChampList As ArrayList
    ' 23/12/2010 date serveur
    Private DateFactory As claDataCubeDateFactory

    ''' <summary>
    ''' Fonction privée permettant de récupérer
    ''' - la liste des champs Cubed
    ''' - la liste des champs List
    ''' </summary>
    ''' <remarks>04/02/2010</remarks>
    Private Sub SqlChamps_GetInfo()
        Dim dr_CubeChamp As dsCubeSchema.dtCubeChampRow
        Dim dtv_CubeChampCubed As DataView
        Dim dtv_CubeChampList As DataView

        Me.ListeCubeChampCubed = New ArrayList
        dtv_CubeChampCubed = New DataView(Me.XSD_RelSchema.dtCubeChamp)
        With dtv_CubeChampCubed
            .RowFilter = "(ListOfValues_Filter<>'') OR " & _
                         "(ListOfValues_Link<>'')"

            For Each drv As DataRowView In dtv_CubeChampCubed
                dr_CubeChamp = CType(drv.Row, dsCubeSchema.dtCubeChampRow)
                Me.ListeCubeChampCubed.Add(dr_CubeChamp.FieldName)
            Next
        End With

        ' 26/03/2010
        Me.ListeCubeChampList = New ArrayList
        dtv_CubeChampList = New DataView(Me.XSD_RelSchema.dtCubeChamp)
        dtv_CubeChampList.RowFilter = "Selected=True"

        For Each drv As DataRowView In dtv_CubeChampList
            dr_CubeChamp = CType(drv.Row, dsCubeSchema.dtCubeChampRow)
            Me.ListeCubeChampList.Add(dr_CubeChamp.FieldName)
        Next
    End Sub

    ''' <summary>
    ''' Réinitialiser les champs permettant de déterminer la requête 
    ''' composant le jeu de données du Cube
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SqlChamps_InitJeuDonne()
        Dim dr_CubeChamp As dsCubeSchema.dtCubeChampRow

        For Each dr_CubeChamp In Me.XSD_RelSchema.dtCubeChamp.Rows
            dr_CubeChamp.HS_SQLSelect = ""
            dr_CubeChamp.HS_SQLGroupBy = ""
            Dim SQLJoin As String = ""
            dr_CubeChamp.HS_SQLJoin = SQLJoin
        Next
    End Sub

    ''' <summary>
    ''' 23/12/2010 date Serveur
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub DataCubeFactory_Init()
        ' 23/12/2010 date Serveur
        With DateFactory
            .NomSQL_AxeTemporel = ""
        End With

        With DateFactory
            ' text Null Axe temporel
            .TextNull_AxeTemporel = ""

            ' Récupérer les informations du champ de l'axe temporel
            If String.IsNullOrWhiteSpace(DateFactory.Criteres.NomChamp_AxeTemporel) Then
                f_Catch_Error("aucun champ n'est défini pour l'axe temporel" _
                    , "", "", "")
                Exit Sub
            Else
                Dim dr_CubeChamp2 As dsCubeSchema.dtCubeChampRow
                dr_CubeChamp2 = Me.XSD_RelSchema.dtCubeChamp.FindByFieldName(DateFactory.Criteres.NomChamp_AxeTemporel)
                If dr_CubeChamp2 Is Nothing Then
                    f_Catch_Error("Le champ " & DateFactory.Criteres.NomChamp_AxeTemporel & " est défini en tant qu'axe temporel," & _
                                  " mais il n'existe pas dans les champs du cube à extraire." _
                    , "", "", "")
                    Exit Sub
                End If

                ' Le nom SQL du champ X est composé par les informations
                ' du champ de la cube stockées dans la table dtCubeChamp
                If String.IsNullOrEmpty(dr_CubeChamp2.JoinAlias.Trim) Then
                    ' cas des champs de la table principale. pas d'ALIAS
                    DateFactory.NomSQL_AxeTemporel = "." + DateFactory.Criteres.NomChamp_AxeTemporel
                Else
                    ' cas des champs d'une table secondaire. il y a un ALIAS
                    DateFactory.NomSQL_AxeTemporel = dr_CubeChamp2.JoinAlias + _
                     "." + DateFactory.Criteres.NomChamp_AxeTemporel
                End If

                ' 23/12/2010 date Serveur
                ' Le texte null de l'axe temporel
                DateFactory.TextNull_AxeTemporel = dr_CubeChamp2.TextNull
            End If
        End With

    End Sub

    ''' <summary>
    ''' Constituer la liste des champs de la table principale 
    ''' ayant pour rôle de stocker les clés primaires, c'est à dire les codes
    ''' des tables liées à la table de base.
    ''' </summary>
    ''' <returns>Retourne la liste des champs de la table principale ayant pour rôle 
    ''' de stocker les clés primaires, c'est à dire les codes
    ''' des tables liées à la table de base.</returns>
    ''' <remarks></remarks>
    Private Function SqlPrimaryKeyTableCube() As String
        Dim InstructionSelect As String = ""
        Dim champ As String

        If dr_CubeInfo.PrimaryKeyTableCube.Length Then

            Dim tabChamps() As String
            Dim ptrChamp As Integer = 0

            ' Répartir 
            tabChamps = dr_CubeInfo.PrimaryKeyTableCube.Split(New Char() {";"c})

            While ptrChamp < tabChamps.Length
                champ = tabChamps(ptrChamp)

                If InstructionSelect.Length > 0 Then
                    InstructionSelect += ", "
                End If
                InstructionSelect = InstructionSelect + " NULL AS " + champ + "" + champ

                ptrChamp += 1
            End While

        End If


        Return InstructionSelect
    End Function

    ''' <summary>
    ''' Remplacer les mots clés représentatifs des dates SQL par la date exacte
    ''' correspondante à la date de l'ERP
    ''' </summary>
    ''' <param name="TextSql"></param>
    ''' <returns>Retourne le SQL après remplacement des dates</returns>
    ''' <remarks></remarks>
    Private Function SqlReplaceCriteriaDate(ByVal TextSql As String) As String
        Dim TextSqlRemplacer As String

        TextSql = TextSql.Trim
        TextSql = Remplacer_MotsClesDates_SQL(TextSql)

        ' Le SQL de l'union est composé du SQL des sous-états
        If TextSql.Length > 0 Then
            If TextSql.ToUpper.StartsWith("SELECT") Then
                TextSqlRemplacer = "SELECT " & TextSql
            Else
                TextSqlRemplacer = "SELECT " & TextSql
            End If
        Else
            TextSqlRemplacer = ""
        End If

        Return TextSqlRemplacer
    End Function

    ''' <summary>
    ''' Cette fonction permet de transformer une condition
    ''' WHERE écrite par l'utilisateur en remplaçant
    ''' les noms des champs par leur versions SQL
    ''' </summary>
    ''' <param name="FilterWhere">Condition où seront remplacés
    ''' les noms des champs par leur versions SQL</param>
    ''' <returns>Retourne la condition avec les noms SQL des 
    ''' champs</returns>
    ''' <remarks></remarks>
    Private Function SqlFilterWhere_GetInfo(ByVal FilterWhere As String, ByVal Cubed As Boolean) As String
        Dim IndiceDeb As Integer
        Dim IndiceFin As Integer
        Dim NomChampsZERP As String
        Dim CubeChampX2 As dsCubeSchema.dtCubeChampRow
        Dim NomChamp_SQLX2 As String
        Dim FilterWhereSQL As String = FilterWhere

        IndiceDeb = FilterWhere.IndexOf(Signe_Dollar)
        While IndiceDeb > -1
            IndiceFin = FilterWhere.IndexOf(Signe_Dollar, IndiceDeb + 1)

            If IndiceFin > IndiceDeb + 1 Then
                NomChampsZERP = FilterWhere.Substring(IndiceDeb + 1, (IndiceFin - IndiceDeb - 1))

                CubeChampX2 = Me.XSD_RelSchema.dtCubeChamp.FindByFieldName(NomChampsZERP)

                If CubeChampX2 IsNot Nothing Then
                    ' 06/04/2010
                    ' Fenetre Source - champs calculés
                    ' le champ calculé est remplacé par la formule de calcul
                    If Cubed Then
                        NomChamp_SQLX2 = CubeChampX2.List_SQLSelect
                        If String.IsNullOrEmpty(NomChamp_SQLX2) Then
                            NomChamp_SQLX2 = CubeChampX2.Cube_SQLSelect
                        End If
                    Else
                        NomChamp_SQLX2 = CubeChampX2.Cube_SQLSelect
                    End If

                    If String.IsNullOrEmpty(NomChamp_SQLX2) Then
                        FilterWhereSQL = FilterWhereSQL.Replace(Signe_Dollar & NomChampsZERP & Signe_Dollar, NomChampsZERP)
                    Else
                        ' champ calculé
                        FilterWhereSQL = FilterWhereSQL.Replace(Signe_Dollar & NomChampsZERP & Signe_Dollar, Parenthese_Gauche _
                                      & NomChamp_SQLX2 & Parenthese_Droite)
                    End If
                Else
                    FilterWhereSQL = FilterWhereSQL.Replace(Signe_Dollar & NomChampsZERP & Signe_Dollar, NomChampsZERP)
                End If

                IndiceDeb = FilterWhere.IndexOf(Signe_Dollar, IndiceFin)
            Else
                IndiceDeb = -1
            End If
        End While

        Return FilterWhereSQL
    End Function

    ''' <summary>
    ''' Remplacer dans le SQL les mots clés de dates par leur valeur
    ''' </summary>
    ''' <param name="p_ChaineSQL">SQL contenant les mots clés de dates</param>
    ''' <returns>Retourne le SQL après remplacement des mots clés</returns>
    ''' <remarks></remarks>
    Public Function Remplacer_MotsClesDates_SQL(ByVal p_ChaineSQL As String) As String
        Dim MotCle As String
        Dim IndiceDeb As Integer
        Dim IndiceFin As Integer

        IndiceDeb = p_ChaineSQL.IndexOf("")
        While IndiceDeb > 0
            IndiceFin = p_ChaineSQL.IndexOf("", IndiceDeb)

            If IndiceFin > 0 Then
                MotCle = p_ChaineSQL.Substring(IndiceDeb, IndiceFin - IndiceDeb + 1)
                DateFactory.Detecter_et_Remplacer_MotCle(p_ChaineSQL, MotCle)
            End If

            IndiceDeb = p_ChaineSQL.IndexOf("", IndiceDeb + 1)
        End While

        Return p_ChaineSQL
    End Function

    ''' <summary>
    ''' Supprimer les espace et la virgule à la fin de la chaîne de caractère
    ''' </summary>
    ''' <param name="Expression">Chaîne de caractère en cours de construction</param>
    ''' <returns>Retourne la chaîne de caractère après la suppression des espaces
    ''' et la virgule à la fin </returns>
    ''' <remarks></remarks>
    Private Function SqlSuppEspaceEtVirguleFinale(ByVal Expression As String) As String
        Return Expression.TrimEnd(" "c, ","c)
    End Function
End Class
