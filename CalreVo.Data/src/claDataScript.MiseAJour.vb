Imports System.IO
Imports System.Xml

Partial Public MustInherit Class claDataScript

#Region "Declaration Variables"

    ' Chemin de l'application frontale

    ' Historique des opérations

    ' Historique des opérations (en cas d'erreur)

    ' Dernière erreur survenue

    ' Compteur d'erreurs

    ' Liste des scripts listés

#End Region

#Region "Evènements"

    ' Evènement de remise à zéro de la barre de progression

    ' Evènement de modification de la barre de progression

    ' Evènement de modification de la label d'informations

#End Region

#Region "Mise à jour de la structure"

    ''' <summary>
    ''' Applies one patch file: checks its layout, then hands the sections of structure_node to
    ''' their handlers in a fixed order, raising Progression after each step, and returns False at
    ''' the first failing handler without doing the rest. Missing sections are skipped, and warnings
    ''' counted during the run are written beside the file at the end.
    ''' </summary>
    Public Function Mise_A_Jour(p_strFichier As String) As Boolean

        Dim Xml As New XmlDocument
        Dim NodeScripts, NodeScript As XmlElement
        Dim NodeElements, NodeElement As XmlElement
        Dim NodePkg, NodePkgElement As XmlElement
        Dim intAvancement As Integer

        ' Reset per call so the last error, journals and warning count describe only this file.
        _strLastError = ""
        _strJournal = ""
        _strJournalWarning = ""
        _warningCount = 0

        ' Remise à zéro de la barre de progression
        RaiseEvent RazProgression()
        ' Progress goes 0 to 100: the elements block adds up to 20, the value is then set to 25,
        ' data items add up to 10, it is set to 40 before the keys, later steps add on, and it is
        ' set to 100 at the end.
        intAvancement = 0
        RaiseEvent SetDescription(New DataScriptEventArg(String.Empty))

        ' Vérification de la présence du fichier XML
        If Not File.Exists(p_strFichier) Then

            ' A missing file gives False; a file that exists but is not well-formed XML makes Load
            ' raise XmlException out of this method.
            _strLastError = "File not found."

            Return False

        End If

        ' Chargement du fichier XML
        Xml.Load(p_strFichier)

        ' Vérification de la racine
        If Xml.ChildNodes(1).Name <> gc_strBalisePatch Then

            ' The root is expected as the second top-level node, after the XML declaration or
            ' another leading node, and must be named "update".
            _strLastError = "Bad structure script."

            Return False

        End If

        ' Signification de la collection de scripts
        NodeScripts = CType(Xml.ChildNodes(1), XmlElement)

        ' Unique contrôle
        If NodeScripts.ChildNodes.Count <> 2 Then

            ' The root must hold exactly two child nodes, package first and structure_node second;
            ' a comment counts as a node here.
            _strLastError = "Not unique control."

            Return False

        End If

        If NodeScripts.ChildNodes(0).Name <> "package" Then

            _strLastError = "Not package."

            Return False

        End If

        If NodeScripts.ChildNodes(1).Name <> "structure_node" Then

            _strLastError = "Bad structure node."

            Return False

        End If

        ' Récupération du script destiné à la structure
        NodeScript = CType(NodeScripts.ChildNodes(1), XmlElement)

        ' Vérification de la présence des éléments sur la version
        NodeElements = CType(FindChildElement(NodeScript, "elements"), XmlElement)

        If NodeElements IsNot Nothing Then

            NodeElement = CType(FindChildElement(NodeElements, "tables"), XmlElement)

            If NodeElement IsNot Nothing Then

                ' tables under elements goes to ParseDatabaseEntries and adds 5 on success.
                If Not ParseDatabaseEntries(NodeElement) Then

                    Return False

                End If

                intAvancement = 5

            End If

            RaiseEvent Progression(New DataScriptEventArg(intAvancement))

            ' Traitement des opérateurs
            NodeElement = CType(FindChildElement(NodeElements, "operators"), XmlElement)

            If NodeElement IsNot Nothing Then

                ' The result of ParseIndexes is not checked, so the operators step never stops the
                ' update.
                ParseIndexes(NodeElement)

                intAvancement += 5

            End If

            RaiseEvent Progression(New DataScriptEventArg(intAvancement))

            ' Traitement des vues
            NodeElement = CType(FindChildElement(NodeElements, "views"), XmlElement)

            If NodeElement IsNot Nothing Then

                If Not ParseConstraints(NodeElement) Then

                    Return False

                End If

                intAvancement += 5

            End If

            RaiseEvent Progression(New DataScriptEventArg(intAvancement))

            ' Traitement des éléments relationnels
            NodeElement = CType(FindChildElement(NodeElements, "relations"), XmlElement)

            If NodeElement IsNot Nothing Then

                If Not ParseKeys(NodeElement) Then

                    Return False

                End If

                intAvancement += 5

            End If

            RaiseEvent Progression(New DataScriptEventArg(intAvancement))

        End If

        ' Set, not added, so the value is 25 whatever the elements block reached.
        intAvancement = 25
        RaiseEvent Progression(New DataScriptEventArg(intAvancement))

        ' Traitement des données
        NodePkg = CType(FindChildElement(NodeScript, "datas"), XmlElement)
        ' Data items come from structure_node/datas/operators: data_item_1 goes to ParseEntries
        ' and data_item_2 to view_insert_data, 5 each.
        NodePkg = CType(FindChildElement(NodePkg, "operators"), XmlElement)

        If NodePkg IsNot Nothing Then

            NodePkgElement = CType(FindChildElement(NodePkg, "data_item_1"), XmlElement)

            If NodePkgElement IsNot Nothing Then

                If Not ParseEntries(NodePkgElement) Then

                    Return False

                End If

                intAvancement += 5

            End If

            RaiseEvent Progression(New DataScriptEventArg(intAvancement))

            NodePkgElement = CType(FindChildElement(NodePkg, "data_item_2"), XmlElement)

            If NodePkgElement IsNot Nothing Then

                If Not view_insert_data(NodePkgElement) Then

                    Return False

                End If

                intAvancement += 5

            End If

            RaiseEvent Progression(New DataScriptEventArg(intAvancement))

        End If

        ' Example: with both data items present the total is 35 here before being set to 40.
        intAvancement = 40
        RaiseEvent Progression(New DataScriptEventArg(intAvancement))

        ' Traitement des clés
        NodePkg = CType(FindChildElement(NodeScript, "keys"), XmlElement)

        If NodePkg IsNot Nothing Then

            ' keys/views goes to ParseEntry and keys/operators to ParseParameters, 10 each, so the
            ' total can reach 60.
            NodePkgElement = CType(FindChildElement(NodePkg, "views"), XmlElement)

            If NodePkgElement IsNot Nothing Then

                If Not ParseEntry(NodePkgElement) Then

                    Return False

                End If

                intAvancement += 10

            End If

            RaiseEvent Progression(New DataScriptEventArg(intAvancement))

            NodePkgElement = CType(FindChildElement(NodePkg, "operators"), XmlElement)

            If NodePkgElement IsNot Nothing Then

                If Not ParseParameters(NodePkgElement) Then

                    Return False

                End If

                intAvancement += 10

            End If

            RaiseEvent Progression(New DataScriptEventArg(intAvancement))

        End If

        ' datas/operators is read a second time for the method, relation, operator, sfunc and node
        ' items, which therefore run after the keys steps above.
        NodePkg = CType(FindChildElement(NodeScript, "datas"), XmlElement)
        NodePkg = CType(FindChildElement(NodePkg, "operators"), XmlElement)

        If NodePkg IsNot Nothing Then

            NodePkgElement = CType(FindChildElement(NodePkg, "data_method"), XmlElement)

            If NodePkgElement IsNot Nothing Then

                If Not ParseDefinition(NodePkgElement) Then

                    Return False

                End If

                intAvancement += 5

            End If

            RaiseEvent Progression(New DataScriptEventArg(intAvancement))

            NodePkgElement = CType(FindChildElement(NodePkg, "data_relation"), XmlElement)

            If NodePkgElement IsNot Nothing Then

                If Not relation_insert_relation(NodePkgElement) Then

                    Return False

                End If

                intAvancement += 5

            End If

            NodePkgElement = CType(FindChildElement(NodePkg, "data_operator"), XmlElement)

            If NodePkgElement IsNot Nothing Then

                If Not relation_insert_operator(NodePkgElement) Then

                    Return False

                End If

                intAvancement += 5

            End If

            RaiseEvent Progression(New DataScriptEventArg(intAvancement))

            RaiseEvent Progression(New DataScriptEventArg(intAvancement))

            NodePkgElement = CType(FindChildElement(NodePkg, "data_sfunc"), XmlElement)

            If NodePkgElement IsNot Nothing Then

                If Not ParseExtendedEntry(NodePkgElement) Then

                    Return False

                End If

                intAvancement += 5

            End If

            RaiseEvent Progression(New DataScriptEventArg(intAvancement))

            NodePkgElement = CType(FindChildElement(NodePkg, "data_node_1"), XmlElement)

            If NodePkgElement IsNot Nothing Then

                If Not ParseRecordVariant(NodePkgElement) Then

                    Return False

                End If

                intAvancement += 5

            End If

            ' data_node_2 goes to ParseTableEntry without adding progress.
            NodePkgElement = CType(FindChildElement(NodePkg, "data_node_2"), XmlElement)

            If NodePkgElement IsNot Nothing Then

                If Not ParseTableEntry(NodePkgElement) Then

                    Return False

                End If

            End If

            RaiseEvent Progression(New DataScriptEventArg(intAvancement))

        End If

        NodePkg = CType(FindChildElement(NodeScript, "keys"), XmlElement)

        If NodePkg IsNot Nothing Then

            NodePkgElement = CType(FindChildElement(NodePkg, "relations"), XmlElement)

            If NodePkgElement IsNot Nothing Then

                ' A relations element only advances progress; no handler is called for it.
                intAvancement += 10

            End If

            RaiseEvent Progression(New DataScriptEventArg(intAvancement))

            NodePkgElement = CType(FindChildElement(NodePkg, "tables"), XmlElement)

            If NodePkgElement IsNot Nothing Then

                ' keys/tables is handled last, after all data items.
                If Not key_primary_operator_insert_data(NodePkgElement) Then

                    Return False

                End If

                intAvancement += 10

            End If

            RaiseEvent Progression(New DataScriptEventArg(intAvancement))

        End If

        ' Set to 100 so the final event reports completion whatever the running total reached.
        intAvancement = 100
        RaiseEvent Progression(New DataScriptEventArg(intAvancement))

        ' Ecriture du journal d'erreur
        If _warningCount > 0 Then

            ' Example: warnings for "C:\Patch\p12.xml" go to "C:\Patch\p12.txt"; a write failure
            ' is swallowed so the method still returns True.
            Try

                File.WriteAllText(Path.ChangeExtension(p_strFichier, ".txt"), _strJournalWarning)

            Catch

            End Try

        End If

        Return True

    End Function

#End Region

#Region "Recherche des scripts à traiter"

    ' Recherche des listes de scripts à traiter
    Public Function Recherche_ListeScripts(p_VersionDepart As Version, p_VersionDestination As Version, p_intRevisionDepart As Integer, p_intRevisionDestination As Integer) As Integer

        ' Rebuilt on every call, filled with the files whose versions fall between the two bounds,
        ' then handed to CheckRevisions; the count returned is taken after that.
        Scripts = New List(Of stInformationScript)

        CollectCompatibleScripts(p_VersionDepart, p_VersionDestination, p_intRevisionDepart, p_intRevisionDestination)

        CheckRevisions()

        Return Scripts.Count

    End Function

    ''' <summary>
    ''' Scans the .xml files of the system folder under _directoryPath and keeps the scripts whose
    ''' application version lies in the inclusive range from departure to destination, then sorts
    ''' them; it always returns True.
    ''' </summary>
    Private Function CollectCompatibleScripts(p_VersionDepart As Version, p_VersionDestination As Version, p_intRevisionDepart As Integer, p_intRevisionDestination As Integer) As Boolean

        Dim info As stInformationScript
        Dim strListeFichier() As String
        Dim strFichier As String

        ' Instanciation de la variable de démarrage et destination de version
        Dim v_version As New Version

        ' Directory.GetFiles raises DirectoryNotFoundException when the system folder is missing
        ' and returns files in no guaranteed order, hence the sort at the end.
        strListeFichier = Directory.GetFiles(_directoryPath & "\system", "*.xml")

        For intBoucleFichier As Integer = 0 To strListeFichier.Length - 1

            strFichier = strListeFichier(intBoucleFichier)

            ' Files for which Informations_Fichier returns Nothing, and those whose version text
            ' does not parse, are skipped.
            info = Informations_Fichier(strFichier)

            If info IsNot Nothing Then

                ' On vérifie que la version de la revision courante soit bien trouvée dans le fichier
                If Version.TryParse(info.strNumVersionApplication, v_version) Then

                    ' On contrôle la modification de la version de l'application, si elle correspond alors elle est inséré dans la liste des scripts à traiter
                    If v_version.CompareTo(p_VersionDepart) >= 0 And v_version.CompareTo(p_VersionDestination) <= 0 Then

                        ' Cas où la version de départs et la version de destinations sont identiques
                        If v_version.CompareTo(p_VersionDepart) = 0 AndAlso v_version.CompareTo(p_VersionDestination) = 0 Then

                            ' When departure and destination share one version, a script is kept
                            ' only if the revisions differ and its revision window lies inside
                            ' them. Example: revisions 3 to 7 keep a script going from 4 to 5 but
                            ' drop one from 2 to 4; equal revisions keep nothing of that version.
                            If p_intRevisionDepart <> p_intRevisionDestination Then

                                If p_intRevisionDepart <= info.intNumRevisionApplication AndAlso p_intRevisionDestination >= info.intNumRevisionResultat Then

                                    Scripts.Add(info)

                                End If

                            End If

                            ' Cas où la version de départs et la version de destinations sont différentes
                        Else

                            ' Any version in range is kept here regardless of revision numbers,
                            ' including scripts at the departure or destination version itself.
                            Scripts.Add(info)

                        End If

                    End If

                End If

            End If

        Next

        ' Final order is defined by stInformationScriptComparer.
        Scripts.Sort(New stInformationScriptComparer)

        Return True

    End Function

#End Region

End Class
