Imports CalreVo.Data, System.Xml
Imports Microsoft.VisualBasic


Partial Public MustInherit Class claDataScript

    '****************************************************************************
    ' Gestion de la base MASTER
    '****************************************************************************

    Private Function ValidateScriptXml(ByVal p_bControleProduits As Boolean) As Boolean
        ' Walks Master.xml and hands each recognised element to its handler, returning False at
        ' the first handler that fails; unknown element names are skipped at every level. The
        ' handlers shown in this class, such as ParseDatabaseEntries and HasValidItems, send
        ' statements through RunJournalQuery, so a walk applies the file rather than only checking
        ' it.
        Dim oDocumentMasterExistant As XmlDocument = New XmlDocument
        Dim str_Fichier_Master As String
        ' The path is built by plain concatenation, so "C:\Scripts" gives "C:\Scripts\Master.xml";
        ' a load failure raises out of this method instead of returning False.
        str_Fichier_Master = _directoryPath & gc_strSeparateurDossier & "Master.xml"

        ' Récupération du XML de définition des données
        oDocumentMasterExistant.Load(str_Fichier_Master)

        ' Top-level nodes are typed as XmlNode, so a declaration or comment before the root falls
        ' to Case Else; only a root named "Masters" is processed.
        For Each oXmlNodeEnfant1 As XmlNode In oDocumentMasterExistant.ChildNodes
            Select Case oXmlNodeEnfant1.Name
                Case "Masters"
                    For Each oXmlNodeEnfant2 As XmlNode In oXmlNodeEnfant1.ChildNodes
                        Select Case oXmlNodeEnfant2.Name
                            Case "Datas"
                                ' From this level down each loop casts its children to XmlElement,
                                ' so a comment or text node among the children of Datas, BASES,
                                ' DOMAINES_BUSINESS or TABLES raises InvalidCastException.
                                For Each oXmlElementEnfant As XmlElement In oXmlNodeEnfant2.ChildNodes
                                    Select Case oXmlElementEnfant.Name
                                        Case "BASES"
                                            For Each oXmlNodeEnfantBases As XmlElement In oXmlElementEnfant.ChildNodes
                                                Select Case oXmlNodeEnfantBases.Name
                                                    ' The same tag maps to different handlers per
                                                    ' section: ADD_BASE_SYSTEM goes to ParseEntry here
                                                    ' but to ParseConstraints under TABLES, and
                                                    ' ADD_BASE_MODULE to ParseParameters here but to
                                                    ' ParseIndexes under TABLES.
                                                    Case "ADD_BASE_SYSTEM"
                                                        If ParseEntry(oXmlNodeEnfantBases) = False Then
                                                            Return False
                                                        End If
                                                    Case "ADD_BASE_MODULE"
                                                        If ParseParameters(oXmlNodeEnfantBases) = False Then
                                                            Return False
                                                        End If
                                                    Case "ADD_BASE_DOSSIER"
                                                        If ParseBaseEntry(oXmlNodeEnfantBases) = False Then
                                                            Return False
                                                        End If
                                                End Select
                                            Next
                                        Case "DOMAINES_BUSINESS"
                                            For Each oXmlNodeEnfantDomaine As XmlElement In oXmlElementEnfant.ChildNodes
                                                ' Only ADD_BASE_MODULE children are read; within
                                                ' each, the six DOMAINE_* tags go to their handlers
                                                ' in document order.
                                                If oXmlNodeEnfantDomaine.Name = "ADD_BASE_MODULE" Then
                                                    For Each oXmlNodeEnfantType As XmlElement In oXmlNodeEnfantDomaine.ChildNodes
                                                        Select Case oXmlNodeEnfantType.Name
                                                            Case "DOMAINE_VAR_TYPE"
                                                                If ParseTableEntry(oXmlNodeEnfantType) = False Then
                                                                    Return False
                                                                End If
                                                            Case "DOMAINE_TABLE_TYPE"
                                                                If ParseRecordVariant(oXmlNodeEnfantType) = False Then
                                                                    Return False
                                                                End If
                                                            Case "DOMAINE_BASE_TYPE"
                                                                If ParseExtendedEntry(oXmlNodeEnfantType) = False Then
                                                                    Return False
                                                                End If
                                                            Case "DOMAINE_PROJET_TYPE"
                                                                If ParseTypeEntry(oXmlNodeEnfantType) = False Then
                                                                    Return False
                                                                End If
                                                            Case "DOMAINE_CHAMP_TYPE"
                                                                If ParseDomainEntry(oXmlNodeEnfantType) = False Then
                                                                    Return False
                                                                End If
                                                            Case "DOMAINE_DEFINITION"
                                                                If ParseDefinition(oXmlNodeEnfantType) = False Then
                                                                    Return False
                                                                End If
                                                        End Select
                                                    Next
                                                End If
                                            Next
                                        Case "TABLES"
                                            For Each oXmlNodeEnfantTable As XmlElement In oXmlElementEnfant.ChildNodes
                                                Select Case oXmlNodeEnfantTable.Name
                                                    Case "ADD_BASE_MODULE"
                                                        If ParseIndexes(oXmlNodeEnfantTable) = False Then
                                                            Return False
                                                        End If
                                                    Case "ADD_BASE_SYSTEM"
                                                        If ParseConstraints(oXmlNodeEnfantTable) = False Then
                                                            Return False
                                                        End If
                                                    Case "ADD_BASE_DOSSIER"
                                                        If ParseDatabaseEntries(oXmlNodeEnfantTable) = False Then
                                                            Return False
                                                        End If
                                                    Case "ADD_KEYS"
                                                        If ParseKeys(oXmlNodeEnfantTable) = False Then
                                                            Return False
                                                        End If
                                                End Select
                                            Next
                                        Case "PRODUCTS"
                                            ' With p_bControleProduits False the PRODUCTS element
                                            ' is skipped entirely.
                                            If p_bControleProduits Then
                                                If HasValidItems(oXmlElementEnfant) = False Then
                                                    Return False
                                                End If
                                            End If
                                    End Select
                                Next
                        End Select
                    Next

                Case Else

            End Select
        Next

        ' Also reached when there is no Masters root or no Datas element, so an unrelated document
        ' yields True.
        Return True

    End Function

    ''' <summary>
    ''' Creates the product database and switches to it: the statement list is rebuilt, filled by
    ''' CollectScriptPaths, passed through ParseLines, and the result of ExecuteStatements is
    ''' returned.
    ''' </summary>
    Public Function Creation_Base_Master(ByVal p_strNomProduit As String) As Boolean

        ' Must come first because CollectScriptPaths only appends; without the reset, statements
        ' from an earlier call would run again.
        Lines = New List(Of String)

        CollectScriptPaths(p_strNomProduit)

        ParseLines()

        Return ExecuteStatements()

    End Function

    Private Sub CollectScriptPaths(ByVal p_strNomProduit As String)

        Dim str_Repertoire_Base As String = String.Empty
        Dim str_NomBase As String
        Dim str_Script As String

        ' Example: product "Paie" gives the database name "PRD_Paie".
        str_NomBase = "PRD_" & p_strNomProduit

        ' str_Repertoire_Base starts empty and is handed to DetermineRepertoireBase before being
        ' used below as a prefix in front of the bracketed database name.
        DetermineRepertoireBase(_oDataConnection, str_Repertoire_Base)

        ' First batch: creates the database only if sys.databases has no row of that name, prints
        ' the name when OBJECT_ID finds nothing at the prefixed path, then selects from it. The
        ' name is escaped as a literal or as an identifier as each spot needs; the prefix is
        ' inserted unescaped.
        str_Script = "IF NOT EXISTS (SELECT * FROM sys.databases WHERE name = " & EncadrerLitteralSql(str_NomBase) &
                    ") CREATE DATABASE " & EncadrerIdentifiantSql(str_NomBase) &
                    "; IF OBJECT_ID(" & EncadrerLitteralSql(str_Repertoire_Base & EncadrerIdentifiantSql(str_NomBase)) &
                    ") IS NULL PRINT " & EncadrerLitteralSql(str_NomBase) &
                    "; SELECT * FROM " & str_Repertoire_Base & EncadrerIdentifiantSql(str_NomBase) &
                    ";"
        Lines.Add(str_Script)

        ' Placed after the creation batch because ALTER DATABASE needs the database to exist.
        str_Script = "ALTER DATABASE " & EncadrerIdentifiantSql(str_NomBase) & " SET RECOVERY SIMPLE;"
        Lines.Add(str_Script)

        ' Added last so the list ends with the new database as the current one.
        str_Script = "USE " & EncadrerIdentifiantSql(str_NomBase)
        Lines.Add(str_Script)

    End Sub

    ''' <summary>
    ''' Bracket-quotes an identifier by doubling each closing bracket, e.g. "PRD_A]B" becomes
    ''' "[PRD_A]]B]"; a Nothing argument raises NullReferenceException.
    ''' </summary>
    Private Shared Function EncadrerIdentifiantSql(ByVal p_strNom As String) As String
        Return "[" & p_strNom.Replace("]", "]]") & "]"
    End Function

    ''' <summary>
    ''' Quotes a T-SQL string literal by doubling each apostrophe, e.g. "PRD_l'an" becomes
    ''' "'PRD_l''an'"; a Nothing argument raises NullReferenceException.
    ''' </summary>
    Private Shared Function EncadrerLitteralSql(ByVal p_strValeur As String) As String
        Return "'" & p_strValeur.Replace("'", "''") & "'"
    End Function

End Class
