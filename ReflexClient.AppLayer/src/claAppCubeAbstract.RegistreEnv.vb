Imports ReflexClient.Common

Partial Public MustInherit Class claAppCubeAbstract
    Inherits claAppRoot

#Region "Instances de composants"

    'Cube d'applications

    'Cube du datawarehouse

    'Extracteur

#End Region

#Region "Variables d'environnement"

#Region "Variables en lecture"

    ''' <summary>
    ''' Value substituted, in single quotes, for both application keywords in
    ''' Debug_Remplacer_MotsCles_SQL.
    ''' </summary>
    Private _Valeur_MotCle_App As String

    ''' <summary>
    ''' Set by Detecter_Modification_Codes_Consolides from the last-refresh registry key and exposed
    ''' read-only as Date_Derniere_Maj_Codes_Consolides.
    ''' </summary>
    Private _Date_Derniere_Maj_Codes_Consolides As DateTime

    ''' <summary>
    ''' Set by Detecter_Modification_Codes_Consolides from the last-modification registry key, then
    ''' compared with the refresh date.
    ''' </summary>
    Private _Date_Derniere_Modif_Codes_Consolides As DateTime

#End Region

#End Region

#Region "Import / Export XML d'environnement"

    ''' <summary>
    ''' Writes back to the environment registry only some rows of the first export table. A row
    ''' qualifies when its cle_fille starts with axe_temporel, organigramme or cube and its valeur
    ''' is exactly "Non" or "Pas de cube". Every other row is ignored, including other values for
    ''' those keys. A cle_fille without a leading backslash gets the current environment prefix
    ''' through Registre_WriteKey_Env.
    ''' </summary>
    Public Sub ImportXML_Config_Axes_et_Mesures()

        For Each o As DataRow In _ds_Export_Config.Tables(0).Rows

            Dim cle_fille As String = CStr(o("cle_fille"))

            If cle_fille.StartsWith("axe_temporel") _
                OrElse cle_fille.StartsWith("organigramme") _
                OrElse cle_fille.StartsWith("cube") Then

                If o("valeur") = "Non" Then

                    Registre_WriteKey_Env(o("cle_fille"), o("valeur"))

                ElseIf o("valeur") = "Pas de cube" Then

                    Registre_WriteKey_Env(o("cle_fille"), o("valeur"))

                End If

            End If

        Next


    End Sub


    ''' <summary>
    ''' Looks for Cube_&lt;name&gt;.xml in the custom folder, then the specific folder, then the
    ''' generic folder, and stops at the first file that exists. A blank specific or generic folder
    ''' is skipped. On success the path goes to the data cube to build its table; on any failure
    ''' _ErrorMsg is set and False is returned.
    ''' </summary>
    Private Function InitDataTableCube_viaXMLen_Env_avecPrefixe(ByVal p_NomCube As String, _
                                              ByVal p_DossierXML_personnalisé As String, _
                                              ByVal p_DossierXML_Generique As String, _
                                              ByVal p_DossierXML_Specifique As String) As Boolean

        Dim ok As Boolean = False

        Dim ChaineXML As String

        ChaineXML = p_DossierXML_personnalisé & "\Cube_" & p_NomCube & ".xml"

        'd'abord, on cherche un cube xml perso pour la data
        ok = My.Computer.FileSystem.FileExists(ChaineXML)

        'ensuite on continue avec celui qu'on a préparé avec le logiciel
        If Not ok Then

            If Not String.IsNullOrWhiteSpace(p_DossierXML_Specifique) Then

                'est ce qu'il existe un cube xml spécifique pour ce client & version produit et cette table
                ChaineXML = p_DossierXML_Specifique & "\Cube_" & p_NomCube & ".xml"

                ok = My.Computer.FileSystem.FileExists(ChaineXML)

            End If

        End If

        If Not ok Then

            If Not String.IsNullOrWhiteSpace(p_DossierXML_Generique) Then

                'est ce qu'il existe un cube xml généré pour ce client & version produit et cette table
                ChaineXML = p_DossierXML_Generique & "\Cube_" & p_NomCube & ".xml"

                ok = My.Computer.FileSystem.FileExists(ChaineXML)

            End If

        End If

        If Not ok Then

            ' ChaineXML holds the last path tried. With the generic folder blank the message names
            ' the specific path, and with both blank it names the custom one.
            Me._ErrorMsg = "Fichier XML du cube introuvable : " & ChaineXML

            Return False

        End If

        If Not _oDataCube.InitDataTableCube_viaXML(p_NomCube, ChaineXML) Then

            ' The data cube's own error text is appended after the two localized lines, so the
            ' cause of a parse failure is kept.
            Me._ErrorMsg = Loc.GetText(Asy.IdRes, "InitDataTableCube_viaXMLen_Env_avecPrefixeError1", "{0}", New String() {p_NomCube}) _
                            & ControlChars.CrLf & Loc.GetText(Asy.IdRes, "InitDataTableCube_viaXMLen_Env_avecPrefixeError2", "Vérifiez le fichier XML du cube.", New String() {}) _
                            & ControlChars.CrLf & _oDataCube.ErrorMsg

            Return False

        End If

        Return True

    End Function


#End Region

#Region "Validit/modif du cube et des codes consolidés"

    ''' <summary>
    ''' Returns True when the consolidated codes were modified after their last refresh. A missing
    ''' refresh key defaults to Date.MinValue and a missing modification key defaults to Now, so
    ''' with neither key present the result is True. If the refresh key holds a later or equal time
    ''' than the modification key, the result is False.
    ''' </summary>
    Public Function Detecter_Modification_Codes_Consolides() As Boolean

        Dim minisotime As String = oDataBase.Registre.ReadKey(SYSTEM_V4_TABLES_CODES_STYPES_LAST_REFRESH, CalreVo.Kernel.DateTimeTools.DateTimeToISO(Date.MinValue))

        Me._Date_Derniere_Maj_Codes_Consolides = CDate(minisotime)

        Dim maxisotime As String = oDataBase.Registre.ReadKey(SYSTEM_V4_TABLES_CODES_STYPES_LAST_MODIF, CalreVo.Kernel.DateTimeTools.DateTimeToISO(Now))

        Me._Date_Derniere_Modif_Codes_Consolides = CDate(maxisotime)

        Return (Me._Date_Derniere_Modif_Codes_Consolides > Me._Date_Derniere_Maj_Codes_Consolides)


    End Function

#End Region

#Region "Variables de registre d'environnement"

    ''' <summary>
    ''' A ClaCryptographie is built with fixed constructor arguments on every call. If encryption
    ''' fails the plain value is returned unchanged, so the result alone does not show whether it
    ''' was encrypted.
    ''' </summary>
    Private Function EncrypteForRegistre(ByVal p_Value As String) As String

        Dim oCrypt As New CalreVo.Kernel.ClaCryptographie("Vis_Envir_Tion", "cyphre1234")

        If oCrypt.EncrypteChaine(p_Value) Then

            EncrypteForRegistre = oCrypt.ChaineEncryptee

        Else

            EncrypteForRegistre = p_Value

        End If

    End Function

    ''' <summary>
    ''' Mirror of EncrypteForRegistre: a value that cannot be decrypted, such as one stored in
    ''' clear, comes back as is.
    ''' </summary>
    Private Function DecrypteForRegistre(ByVal p_Value As String) As String

        Dim oCrypt As New CalreVo.Kernel.ClaCryptographie("Vis_Envir_Tion", "cyphre1234")

        If oCrypt.DecrypteChaine(p_Value) Then

            DecrypteForRegistre = oCrypt.ChaineDecryptee

        Else

            DecrypteForRegistre = p_Value

        End If

    End Function

    ''' <summary>
    ''' ds is cleared first, so afterwards it holds only the keys under the prefix. A prefix
    ''' starting with a backslash is taken as absolute; otherwise it becomes
    ''' "\&lt;_Id_env&gt;\prefix", so environment 2 and "cube" give "\2\cube". Every Registre_*_Env
    ''' method below resolves keys the same way.
    ''' </summary>
    Public Sub Registre_Fill_Liste_Env(ByRef ds As dsRegistre0, ByVal p_KeyPrefix As String)

        Dim p_KeyPrefixLocal As String

        If p_KeyPrefix.StartsWith("\") Then

            p_KeyPrefixLocal = p_KeyPrefix

        Else

            p_KeyPrefixLocal = "\" & Me._Id_env & "\" & p_KeyPrefix

        End If

        ds.Clear()

        oDataBase.Registre.Fill_Liste_Registre(ds, p_KeyPrefixLocal)

    End Sub

    Public Function Registre_ReadKey_Env(ByVal p_Key As String, _
                                   Optional ByVal p_ValeurDefaut As String = "", _
                                   Optional ByVal p_Decrypte As Boolean = False) As String

        Dim p_KeyLocal As String

        If p_Key.StartsWith("\") Then

            p_KeyLocal = p_Key

        Else

            p_KeyLocal = "\" & Me._Id_env & "\" & p_Key

        End If


        ' The default is encrypted before the read so the returned string always goes through the
        ' same decryption. A missing key therefore yields p_ValeurDefaut back.
        If p_Decrypte Then

            Registre_ReadKey_Env = DecrypteForRegistre(oDataBase.Registre.ReadKey(p_KeyLocal, EncrypteForRegistre(p_ValeurDefaut)))

        Else

            Registre_ReadKey_Env = oDataBase.Registre.ReadKey(p_KeyLocal, p_ValeurDefaut)

        End If

    End Function

    Public Sub Registre_WriteKey_Env(ByVal p_Key As String, _
                                         ByVal p_Valeur As String, _
                                         Optional ByVal p_Encrypte As Boolean = False)


        Dim p_KeyLocal As String

        If p_Key.StartsWith("\") Then

            p_KeyLocal = p_Key

        Else

            p_KeyLocal = "\" & Me._Id_env & "\" & p_Key

        End If

        Dim valeur As String

        If p_Encrypte Then

            valeur = EncrypteForRegistre(p_Valeur)

        Else

            valeur = p_Valeur

        End If

        ' The stored string is the encrypted one when p_Encrypte is True, so such keys must be
        ' read back with p_Decrypte True.
        oDataBase.Registre.WriteKey(p_KeyLocal, valeur)

    End Sub

#Region "Export Import de registre en env"


    ''' <summary>
    ''' Reads the key, or p_ValeurDefaut when it is absent, and adds it to the export dataset under
    ''' variables_application with the resolved absolute key.
    ''' </summary>
    Public Sub Registre_ExportKey_Env(ByVal p_Key As String, _
                                     ByVal p_ValeurDefaut As String)

        Dim dr As DataRow = Me._ds_Export_Config.Tables(0).NewRow

        Dim p_KeyLocal As String

        If p_Key.StartsWith("\") Then

            p_KeyLocal = p_Key

        Else

            p_KeyLocal = "\" & Me._Id_env & "\" & p_Key

        End If

        Dim valeur As String = oDataBase.Registre.ReadKey(p_KeyLocal, p_ValeurDefaut)

        Me.Registre_Export_Element_Env("variables_application", p_KeyLocal, valeur)

    End Sub

    ''' <summary>
    ''' Each registry row under the resolved root becomes one element under
    ''' enregistrements_de_variables, with its value exported exactly as stored.
    ''' </summary>
    Public Sub Registre_ExportKey_Like_Env(ByVal p_RacineCle As String)

        Dim p_KeyLocal As String

        If p_RacineCle.StartsWith("\") Then

            p_KeyLocal = p_RacineCle

        Else

            p_KeyLocal = "\" & Me._Id_env & "\" & p_RacineCle

        End If

        Dim ds As New dsRegistre0

        oDataBase.Registre.Fill_Liste_Registre(ds, p_KeyLocal)

        For Each dr As dsRegistre0.crms_registreRow In ds.crms_registre.Rows

            Me.Registre_Export_Element_Env("enregistrements_de_variables", dr.cle, dr.valeur)

        Next

    End Sub

    ''' <summary>
    ''' Appends one row to the first table of _ds_Export_Config. That table must already exist with
    ''' cle_pere, cle_fille and valeur columns.
    ''' </summary>
    Public Sub Registre_Export_Element_Env(ByVal p_TableName As String, ByVal p_Cle As String, ByVal p_Valeur As String)

        Dim dr As DataRow = Me._ds_Export_Config.Tables(0).NewRow

        dr("cle_pere") = p_TableName

        ' Keys beginning with \Etab_ lose their first path segment, since IndexOf looks for the
        ' next backslash from index 4; "\Etab_3\cube_X" becomes "cube_X". Other keys keep their
        ' full path.
        If p_Cle.StartsWith("\Etab_") Then

            dr("cle_fille") = p_Cle.Substring(p_Cle.IndexOf("\", 4) + 1)

        Else

            dr("cle_fille") = p_Cle

        End If

        dr("valeur") = p_Valeur

        Me._ds_Export_Config.Tables(0).Rows.Add(dr)

    End Sub

#End Region

    Public Sub Registre_DeleteKey_Env(ByVal p_Key As String)

        Dim p_KeyLocal As String

        If p_Key.StartsWith("\") Then

            p_KeyLocal = p_Key

        Else

            p_KeyLocal = "\" & Me._Id_env & "\" & p_Key

        End If

        oDataBase.Registre.DeleteKey(p_KeyLocal)

    End Sub

    ''' <summary>
    ''' Only roots beginning with \Gestion_Lancement or with the consolidated-codes root are
    ''' deleted. Any other root returns silently, which limits this wildcard delete to those two
    ''' trees.
    ''' </summary>
    Public Sub Registre_DeleteKey_Like_Env(ByVal p_RacineCle As String)

        If Not p_RacineCle.StartsWith("\Gestion_Lancement") _
            AndAlso Not p_RacineCle.StartsWith(Chaine_SYSTEM_V4_TABLES_CODES_CONSOLIDES) Then Exit Sub

        Dim p_KeyLocal As String

        If p_RacineCle.StartsWith("\") Then

            p_KeyLocal = p_RacineCle

        Else

            p_KeyLocal = "\" & Me._Id_env & "\" & p_RacineCle

        End If

        oDataBase.Registre.DeleteKeysLike(p_KeyLocal)

    End Sub

#End Region

#Region "Debug"

    ''' <summary>
    ''' Without a datamart, returns a new dataset holding one empty table with the external-data
    ''' table name. Otherwise it clones the datamart structure without its rows and lets the
    ''' extractor fill it.
    ''' </summary>
    Public Function Debug_Get_Dataset_Donnees_Externes_From_Database() As DataSet

        Dim dsResultat As DataSet = Nothing

        Dim ds As DataSet = Me._oAppExternal.dsDatamart

        If ds Is Nothing Then

            dsResultat = New DataSet
            dsResultat.Tables.Add(NOM_TABLE_ENV_LIVE_DONNEES_EXTERNES)

        Else

            dsResultat = Me._oAppExternal.dsDatamart.Clone()

            _oDataExtractor.Debug_Fill_Table_Temporaire_Donnees_Externes(dsResultat)

        End If

        Return dsResultat

    End Function

    ''' <summary>
    ''' Replaces the application and time-axis keywords by quoted values. Each OLDEST keyword is
    ''' then resolved by running it as a scalar SQL query at the reference date.
    ''' </summary>
    Public Function Debug_Remplacer_MotsCles_SQL(ByVal p_ChaineSQL As String) As String

        Dim indderniervirgule As Integer
        Dim indespace As Integer

        Dim oldesttype As String
        Dim soldecode As String = ""

        p_ChaineSQL = p_ChaineSQL.Replace(EDUC_MOTCLE_APP_AXETEMPOREL, "'" & Me._oDataExtractor.DateFactory.NomSQL_AxeTemporel & "'")

        p_ChaineSQL = p_ChaineSQL.Replace(EDUC_MOTCLE_RES_AXETEMPOREL, "'" & Me._oDataExtractor.DateFactory.NomSQL_AxeTemporel & "'")

        p_ChaineSQL = p_ChaineSQL.Replace(EDUC_MOTCLE_APP_CAMPUS, "'" & Me._Valeur_MotCle_App & "'")

        p_ChaineSQL = p_ChaineSQL.Replace(EDUC_MOTCLE_APP_MODULE, "'" & Me._Valeur_MotCle_App & "'")

        indderniervirgule = p_ChaineSQL.IndexOf(EDUC_MOTCLE_CODE_OLDEST)

        'Ok dans le cas où il y a plusieurs mots clés OLDEST sur une ligne
        Do While indderniervirgule > -1

            ' The token runs from the keyword up to the next space, space included; a keyword with
            ' no following space is left unchanged.
            indespace = p_ChaineSQL.IndexOf(" ", indderniervirgule)

            If indespace > -1 Then

                oldesttype = p_ChaineSQL.Substring(indderniervirgule, indespace - indderniervirgule + 1)

                ' "select " followed by the token is executed, and every occurrence of that token
                ' is replaced by the result when the result is not empty.
                soldecode = Me._oDataExtractor.Debug_SQL_ExecuteScalar("select " & oldesttype, Me._Date_Reference).ToString()

                If soldecode.Length > 0 Then

                    p_ChaineSQL = p_ChaineSQL.Replace(oldesttype, soldecode)

                End If

            End If

            ' The search resumes one character after the previous match, so several keywords on
            ' the same line are each handled.
            indderniervirgule = p_ChaineSQL.IndexOf(EDUC_MOTCLE_CODE_OLDEST, indderniervirgule + 1)

        Loop

        Return p_ChaineSQL

    End Function

    Private Function Execute_Young_Requete_SQL(ByVal p_SQLYoung As String, ByVal p_DateMaxi As DateTime) As String

        Dim s As String = Me._oDataExtractor.Debug_SQL_ExecuteScalar(p_SQLYoung, p_DateMaxi).ToString()
        Return p_SQLYoung & " && Result > " & s & " && Previous Request >" & Me._oDataCube.LastRequest & " && Previous Request >"

    End Function

#End Region


End Class
