Imports System.Xml

Partial Public MustInherit Class claDataScript

    ''' <summary>
    ''' Lit l'en-tête d'un patch : les attributs de sa racine
    ''' </summary>
    ''' <param name="p_xdoXml">Patch chargé</param>
    ''' <param name="p_infos">Informations du script à compléter</param>
    ''' <returns>Faux si les versions du patch manquent</returns>
    Private Function LireEnTetePatch(ByVal p_xdoXml As XmlDocument, ByVal p_infos As stInformationScript) As Boolean
        Dim eleRacine As XmlElement = CType(p_xdoXml.ChildNodes(1), XmlElement)

        With p_infos
            .strDescription = eleRacine.GetAttribute("Description")
            .strNumVersionProgramme = eleRacine.GetAttribute("Version-Programme")
            .strCodeProgramme = eleRacine.GetAttribute("Code-Programme")
            ' Le patch s'applique à la version dont il dépend et amène la base à sa propre version
            .strNumVersionApplication = eleRacine.GetAttribute("Fichier-Dependance")
            .strNumVersionResultat = eleRacine.GetAttribute("Version-Fichier")
            Integer.TryParse(eleRacine.GetAttribute("Revision-Fichier-Dependance"), .intNumRevisionApplication)
            Integer.TryParse(eleRacine.GetAttribute("Revision-Fichier"), .intNumRevisionResultat)
            Boolean.TryParse(eleRacine.GetAttribute("MultiPasse"), .blnMultiPasse)

            _description = .strDescription
            _programVersionNumber = .strNumVersionProgramme
            _programCode = .strCodeProgramme
            _dependencyFileVersion = .strNumVersionApplication
            _fileVersionNumber = .strNumVersionResultat
            _isMultiPass = .blnMultiPasse

            If .strNumVersionApplication.Length = 0 OrElse .strNumVersionResultat.Length = 0 Then
                _strLastError = "Le fichier n'indique pas ses versions."
                Return False
            End If
        End With

        Return True
    End Function

    Private Function ParseBaseEntry(ByVal Element As XmlElement) As Boolean
        Return RunEntryStatements(Element, "")
    End Function

    Private Function ParseTypeEntry(ByVal Element As XmlElement) As Boolean
        Return RunEntryStatements(Element, "")
    End Function

    Private Function ParseDomainEntry(ByVal Element As XmlElement) As Boolean
        Return RunEntryStatements(Element, "")
    End Function

    Private Function view_insert_data(ByVal Element As XmlElement) As Boolean
        Return RunEntryStatements(Element, "")
    End Function

    Private Function relation_insert_relation(ByVal Element As XmlElement) As Boolean
        Return RunEntryStatements(Element, "")
    End Function

    Private Function relation_insert_operator(ByVal Element As XmlElement) As Boolean
        Return RunEntryStatements(Element, "")
    End Function

    Private Function key_primary_operator_insert_data(ByVal Element As XmlElement) As Boolean
        Return RunEntryStatements(Element, "")
    End Function

    ''' <summary>
    ''' Pour chaque entrée de l'élément, lance la commande du modèle (caché comme ceux des autres
    ''' sections) remplie avec les textes des sous-éléments de l'entrée, dans leur ordre
    ''' </summary>
    Private Function RunEntryStatements(ByVal Element As XmlElement, ByVal p_strModele As String) As Boolean
        Dim Valeurs As List(Of String)
        Dim strCommande As String

        For Each Noeud1 As XmlNode In Element.ChildNodes
            Valeurs = New List(Of String)
            For Each Noeud2 As XmlNode In Noeud1.ChildNodes
                Valeurs.Add(Noeud2.InnerText)
            Next
            strCommande = String.Format(p_strModele, Valeurs.ToArray())
            If strCommande.Trim.Length = 0 Then Continue For
            If Not RunJournalQuery(strCommande) Then Return False
        Next

        Return True
    End Function

End Class
