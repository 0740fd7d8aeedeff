Imports System.Text
Imports System.Text.RegularExpressions
Imports System.IO
Imports System.Xml

Partial Public Class claParseScript
    ''' <summary>
    ''' Path of the script to read; it must be set through Fichier_Source before Parse.
    ''' </summary>
    Private fisSource As String
    Private fisDestination As String
    ''' <summary>
    ''' Reader and writer opened during Parse and released by Fermer_Fichiers in Parse's Finally
    ''' block, whatever the outcome.
    ''' </summary>
    Private s_In As TextReader
    Private s_Out As TextWriter
    ''' <summary>
    ''' Whole script text, read once by Lire_Script. Every extractor and Verifier_Resultat runs its
    ''' regular expression over this same string instead of reading the file again.
    ''' </summary>
    Private Contenu As String
    ''' <summary>
    ''' Output tree, rebuilt by Prendre_Sortie on each Parse. The second child of its root is the
    ''' section that most extractors write under.
    ''' </summary>
    Private XMLDoc As XmlDocument
    ''' <summary>
    ''' Cleared at the start of Parse and then appended to, so after a run it holds a failure
    ''' message, the verification lines, or both.
    ''' </summary>
    Private str_Message_Erreur As String
    ''' <summary>
    ''' Header values supplied by the caller before Parse and copied into the header element by
    ''' Ecrire_Entete.
    ''' </summary>
    Private str_Description As String
    Private str_Code_Programme As String
    Private str_Version_Programme As String
    Private str_Version_Fichier As String
    Private str_Version_Fichier_Dependance As String
    Private intRevisionFichier As Integer
    Private intRevisionFichierDependance As Integer
    Private blnMultiPasse As Boolean
    ''' <summary>
    ''' Messages from the three checks of Verifier_Resultat. Parse copies them into
    ''' str_Message_Erreur on success as well as on failure.
    ''' </summary>
    Private lstErreurs As List(Of String) = New List(Of String)

    ''' <summary>
    ''' Raised at fixed points of Parse with a percentage from 0 to 100. The step at 90 covers both
    ''' the function and the setup extraction, since no event is raised between them.
    ''' </summary>
    Public Event Progression(ByRef e As ScriptProgressionEventArg)

    ''' <summary>
    ''' Only the paths and streams are set here; header strings stay Nothing and revisions stay 0
    ''' until set through the properties.
    ''' </summary>
    Public Sub New()
        fisSource = String.Empty
        fisDestination = String.Empty
        s_In = Nothing
        s_Out = Nothing
    End Sub

    ''' <summary>
    ''' Must name an existing file: Lire_Script rejects a blank path and a missing file.
    ''' </summary>
    Public Property [Fichier_Source] As String
        Get
            Return fisSource
        End Get
        Set(value As String)
            fisSource = value
        End Set
    End Property

    ''' <summary>
    ''' The file at this path is opened with a StreamWriter, which replaces any existing content.
    ''' </summary>
    Public Property [Fichier_Destination] As String
        Get
            Return fisDestination
        End Get
        Set(value As String)
            fisDestination = value
        End Set
    End Property

    ''' <summary>
    ''' Outcome text of the last Parse, read-only for callers.
    ''' </summary>
    Public ReadOnly Property Message_Erreur As String
        Get
            Return str_Message_Erreur
        End Get
    End Property

    ''' <summary>
    ''' Like the other header properties, this only affects the output when set before Parse,
    ''' because Prendre_Sortie writes the header as soon as it creates the output tree.
    ''' </summary>
    Public Property Description As String
        Get
            Return str_Description
        End Get
        Set(value As String)
            str_Description = value
        End Set
    End Property

    Public Property Numero_Version_Programme As String
        Get
            Return str_Version_Programme
        End Get
        Set(value As String)
            str_Version_Programme = value
        End Set
    End Property

    Public Property Numero_Version_Fichier As String
        Get
            Return str_Version_Fichier
        End Get
        Set(value As String)
            str_Version_Fichier = value
        End Set
    End Property

    Public Property Version_Fichier_Dependance As String
        Get
            Return str_Version_Fichier_Dependance
        End Get
        Set(value As String)
            str_Version_Fichier_Dependance = value
        End Set
    End Property

    Public Property Code_Programme As String
        Get
            Return str_Code_Programme
        End Get
        Set(value As String)
            str_Code_Programme = value
        End Set
    End Property

    Public Property EstMultiPasse As Boolean
        Get
            Return blnMultiPasse
        End Get
        Set(value As Boolean)
            blnMultiPasse = value
        End Set
    End Property

    ''' <summary>
    ''' Written into the header as decimal text by CStr, for example 3 becomes "3".
    ''' </summary>
    Public Property Numero_Revision_Fichier As Integer
        Get
            Return intRevisionFichier
        End Get
        Set(value As Integer)
            intRevisionFichier = value
        End Set
    End Property

    Public Property Numero_Revision_Dependance As Integer
        Get
            Return intRevisionFichierDependance
        End Get
        Set(value As Integer)
            intRevisionFichierDependance = value
        End Set
    End Property


    ''' <summary>
    ''' Turns the script into the XML output in a fixed order: read the script, create the output
    ''' tree and its header, run each section extractor over the whole script text, save, then
    ''' compare counts. Every extractor here returns True, so a False result comes from reading,
    ''' from creating the output, from an exception or from the final count check.
    ''' </summary>
    Public Function Parse() As Boolean
        ' Reset first because later steps append to this text with &=.
        str_Message_Erreur = String.Empty
        Try
            If Not Lire_Script() Then
                Return False
            End If
            If Not Prendre_Sortie() Then
                Return False
            End If
            ' XMLDoc.ChildNodes(1) is the root element, because index 0 is the declaration.
            ' Despite its name, eleEntete therefore holds the root, and each extractor indexes the
            ' root's children itself.
            Dim eleEntete As XmlElement = XMLDoc.ChildNodes(1)
            RaiseEvent Progression(New ScriptProgressionEventArg(0))
            If Not Ecrire_Commande_Micro_Entete(eleEntete) Then
                Return False
            End If

            RaiseEvent Progression(New ScriptProgressionEventArg(10))
            If Not Ecrire_Commande_Micro_Librairie_Dependance(eleEntete) Then
                Return False
            End If

            RaiseEvent Progression(New ScriptProgressionEventArg(20))
            If Not Ecrire_Commande_Micro_Programme_Principal(eleEntete) Then
                Return False
            End If

            RaiseEvent Progression(New ScriptProgressionEventArg(30))
            If Not Ecrire_Commande_Micro_Module(eleEntete) Then
                Return False
            End If

            RaiseEvent Progression(New ScriptProgressionEventArg(40))
            If Not Ecrire_Tags_Langue(eleEntete) Then
                Return False
            End If

            RaiseEvent Progression(New ScriptProgressionEventArg(50))
            If Not Ecrire_Commande_Micro_Dependance_Librairie(eleEntete) Then
                Return False
            End If

            RaiseEvent Progression(New ScriptProgressionEventArg(60))
            If Not Ecrire_Contenu_Micro_Liste(eleEntete) Then
                Return False
            End If

            RaiseEvent Progression(New ScriptProgressionEventArg(70))
            If Not Ecrire_Contenu_Micro_ToolBar(eleEntete) Then
                Return False
            End If

            RaiseEvent Progression(New ScriptProgressionEventArg(80))
            If Not Ecrire_Contenu_Micro_Tools(eleEntete) Then
                Return False
            End If

            RaiseEvent Progression(New ScriptProgressionEventArg(90))
            If Not Ecrire_Commande_Micro_Fonction(eleEntete) Then
                Return False
            End If

            If Not Ecrire_Contenu_Micro_Setup(eleEntete) Then
                Return False
            End If

            RaiseEvent Progression(New ScriptProgressionEventArg(95))
            If Not Ecrire_Commande_Micro_Commentaire(eleEntete) Then
                Return False
            End If

            RaiseEvent Progression(New ScriptProgressionEventArg(100))
            ' Saved before the check, so the output file holds the full result even when
            ' Verifier_Resultat then reports a mismatch.
            XMLDoc.Save(s_Out)

            ' On any mismatch Parse returns False, and Message_Erreur holds the messages of all
            ' three checks, including those that matched.
            If Not Verifier_Resultat(eleEntete) Then
                For Each Message As String In Me.lstErreurs
                    str_Message_Erreur &= Message & vbCrLf
                Next
                Return False
            End If

            ' On success the check messages are still reported, so Message_Erreur holds three
            ' lines, one per check.
            For Each Message As String In Me.lstErreurs
                str_Message_Erreur &= Message & vbCrLf
            Next
        Catch ex As Exception
            ' The exception text is appended to whatever was already there and Parse returns
            ' False; the Finally block below still runs.
            str_Message_Erreur &= ex.Message
            Return False
        Finally
            ' Runs on every path, including the early returns above, so both streams are closed
            ' whatever the outcome.
            Fermer_Fichiers()
        End Try

        Return True
    End Function

    ''' <summary>
    ''' Validates the source path, then reads the whole file into Contenu. The reader stays open
    ''' here and is closed later by Fermer_Fichiers.
    ''' </summary>
    Private Function Lire_Script() As Boolean
        If fisSource.Trim.Length = 0 Then
            str_Message_Erreur = "Vous avez que spécifier le nom du fichier source"
            Return False
        End If

        If Not System.IO.File.Exists(fisSource) Then
            str_Message_Erreur = "Erreur, le fichier script {0} n'est pas trouvé"
            Return False
        End If
        Try
            ' The third argument turns on byte-order-mark detection: a file with a BOM is read in
            ' that encoding, and one without falls back to Encoding.Default.
            s_In = New StreamReader(fisSource, Encoding.Default, True)
            Contenu = s_In.ReadToEnd
            ' A zero-length file fails here, before any output file is opened.
            If Contenu.Length = 0 Then
                str_Message_Erreur = "Erreur, le fichier est vide"
                Return False
            End If
        Catch ex As Exception
            str_Message_Erreur = ""
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Opens the destination writer and builds the skeleton that every later step relies on: the
    ''' declaration, the root, a header element filled by Ecrire_Entete, then a second element under
    ''' the root. The extractors reach that second element as ChildNodes(1) of the root, so the
    ''' order of these AppendChild calls must stay as it is.
    ''' </summary>
    Private Function Prendre_Sortie() As Boolean
        Dim docDeclaration As XmlDeclaration
        Dim eleEntete As XmlElement
        Dim eleRacine As XmlElement

        If fisDestination.Trim.Length = 0 Then
            str_Message_Erreur = "Vous avez que spécifier le nom du fichier de destination"
            Return False
        End If

        If Not System.IO.File.Exists(fisDestination) = False Then
            str_Message_Erreur = "Erreur, le fichier de destination {0} n'existe pas"
            Return False
        End If
        Try
            ' StreamWriter with a path creates the file or overwrites it. Nothing is written to it
            ' until XMLDoc.Save in Parse.
            s_Out = New StreamWriter(fisDestination)

            XMLDoc = New XmlDocument
            ' The declaration is appended first, which is why the root ends up at index 1 of
            ' XMLDoc.ChildNodes.
            docDeclaration = XMLDoc.CreateNode(XmlNodeType.XmlDeclaration, "", "")
            docDeclaration.Standalone = "no"
            XMLDoc.AppendChild(docDeclaration)
            eleRacine = XMLDoc.CreateNode(XmlNodeType.Element, "Racine", "")
            XMLDoc.AppendChild(eleRacine)
            eleEntete = XMLDoc.CreateNode(XmlNodeType.Element, "Entête", "")
            eleRacine.AppendChild(eleEntete)
            ' Header fields are written at this point, so property changes made later have no
            ' effect on the output.
            Ecrire_Entete(eleEntete)
            eleEntete = XMLDoc.CreateNode(XmlNodeType.Element, "", "")
            eleRacine.AppendChild(eleEntete)
        Catch ex As Exception
            str_Message_Erreur = ""
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Writes the eight header values as child elements in a fixed order. Revisions go through CStr
    ''' and MultiPasse through Boolean.ToString, so the flag appears as "True" or "False".
    ''' </summary>
    Private Function Ecrire_Entete(ByRef e As XmlElement) As Boolean
        Ecrire_Commande_Micro(e, "Description", str_Description)
        Ecrire_Commande_Micro(e, "Version-Programme", str_Version_Programme)
        Ecrire_Commande_Micro(e, "Version-Fichier", str_Version_Fichier)
        Ecrire_Commande_Micro(e, "Fichier-Dependance", str_Version_Fichier_Dependance)
        Ecrire_Commande_Micro(e, "Revision-Fichier", CStr(intRevisionFichier))
        Ecrire_Commande_Micro(e, "Revision-Fichier-Dependance", CStr(intRevisionFichierDependance))
        Ecrire_Commande_Micro(e, "Code-Programme", str_Code_Programme)
        Ecrire_Commande_Micro(e, "MultiPasse", blnMultiPasse.ToString)

        Return True
    End Function

    ''' <summary>
    ''' Closes both streams and clears both fields in Finally, even when a Close throws, so a
    ''' repeated call does nothing. Parse ignores the return value.
    ''' </summary>
    Private Function Fermer_Fichiers() As Boolean
        ' Persuant à la rencontre d'une erreur obtenu inconnue, il faut prendre possession des fichiers
        'de façon singulière.
        Try
            If s_In IsNot Nothing Then
                s_In.Close()
            End If
            If s_Out IsNot Nothing Then
                s_Out.Close()
            End If
        Catch ex As Exception
            Return False
        Finally
            s_In = Nothing
            s_Out = Nothing
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Writes five children, from groups 1 to 5 in order, only when the pattern matches the text
    ''' exactly once. Zero or several matches write nothing and still return True.
    ''' </summary>
    Private Function Ecrire_Commande_Micro_Version(strTexte As String, ByRef eleNoeud As XmlNode) As Boolean
        Dim rxRegex As Regex = New Regex("")
        Dim mtcText As MatchCollection = rxRegex.Matches(strTexte)

        If mtcText.Count = 1 Then
            Dim strValeur1 As String = mtcText(0).Groups(1).Value
            Dim strValeur2 As String = mtcText(0).Groups(2).Value
            Dim strValeur3 As String = mtcText(0).Groups(3).Value
            Dim strValeur4 As String = mtcText(0).Groups(4).Value
            Dim strValeur5 As String = mtcText(0).Groups(5).Value
            Ecrire_Commande_Micro(eleNoeud, "", strValeur1)
            Ecrire_Commande_Micro(eleNoeud, "", strValeur2)
            Ecrire_Commande_Micro(eleNoeud, "", strValeur3)
            Ecrire_Commande_Micro(eleNoeud, "", strValeur4)
            Ecrire_Commande_Micro(eleNoeud, "", strValeur5)
        End If

        Return True
    End Function

    ''' <summary>
    ''' Finds or creates the library section two levels below the shared section. For each match it
    ''' appends one element and lets Ecrire_Commande_Micro_Librairie fill it from the match text.
    ''' That call's result is not checked, so a library whose text cannot be parsed leaves an empty
    ''' element and Parse goes on.
    ''' </summary>
    Private Function Ecrire_Commande_Micro_Librairie_Dependance(ByRef e As XmlElement) As Boolean
        Dim strTexte As String
        Dim eleParent As XmlNode
        Dim eleLibrairie As XmlNode
        Dim rxRegex As Regex = New Regex("")
        Dim mtcText As MatchCollection = rxRegex.Matches(Contenu)

        eleParent = Trouver_Noeud(e.ChildNodes(1), "", True)
        eleParent = Trouver_Noeud(eleParent, "", True)

        For i As Integer = 0 To mtcText.Count - 1
            eleLibrairie = XMLDoc.CreateNode(XmlNodeType.Element, "", "")
            eleParent.AppendChild(eleLibrairie)
            strTexte = mtcText(i).Value
            Ecrire_Commande_Micro_Librairie(strTexte, eleLibrairie)
        Next

        Return True
    End Function

    ''' <summary>
    ''' Splits one library block into a header, a list of file lines and a trailing remainder, all
    ''' written as children of eleLibrairie. The header must match exactly once, or the method
    ''' returns False before writing anything.
    ''' </summary>
    Private Function Ecrire_Commande_Micro_Librairie(strTexte As String, ByRef eleLibrairie As XmlNode) As Boolean
        Dim intLongueur As Integer
        Dim intIndex As Integer
        Dim eleFichiers As XmlNode
        Dim strLigne As String
        Dim strValeur As String
        Dim strComplement As String
        Dim strReste As String
        Dim rxRegex As Regex = New Regex("")
        Dim mtcText As MatchCollection = rxRegex.Matches(strTexte)

        If mtcText.Count <> 1 Then
            Return False
        End If

        ' When group 3 is empty the header carries a single value, taken from group 2, and the
        ' complement is empty. Otherwise group 2 is the complement and group 3 is the value.
        If mtcText(0).Groups(3).Length = 0 Then
            strComplement = ""
            strValeur = mtcText(0).Groups(2).Value
        Else
            strComplement = mtcText(0).Groups(2).Value
            strValeur = mtcText(0).Groups(3).Value
        End If
        Ecrire_Commande_Micro(eleLibrairie, "", strValeur)
        Ecrire_Commande_Micro(eleLibrairie, "", strComplement)

        ' Only line matches that start at or after this length are read as files. For a
        ' 40-character header, a match at index 38 is skipped and one at index 41 is kept. The
        ' comparison uses the header's length rather than its end position, so it lines up when
        ' the header match starts at index 0.
        intLongueur = mtcText(0).Length
        rxRegex = New Regex("")
        mtcText = rxRegex.Matches(strTexte)
        ' The files element is created even when no line qualifies, so it can be left empty.
        eleFichiers = Ecrire_Commande_Micro(eleLibrairie, "", "")

        For intIndex = 0 To mtcText.Count - 1
            If mtcText(intIndex).Index >= intLongueur Then
                If mtcText(intIndex).Value.Trim.Length > 0 Then
                    ' A line beginning with either end marker closes the file list. intIndex is
                    ' moved past that line before leaving the loop, so the remainder starts on the
                    ' next line.
                    If mtcText(intIndex).Value.Trim.StartsWith("") OrElse mtcText(intIndex).Value.Trim.StartsWith("") Then
                        intIndex += 1
                        Exit For
                    ElseIf Not mtcText(intIndex).Value.Trim.StartsWith("") Then
                        strLigne = mtcText(intIndex).Value
                        strLigne = strLigne.Trim
                        ' One trailing separator character is dropped from each kept line.
                        If Right(strLigne, 1) = "" Then
                            strLigne = strLigne.Substring(0, strLigne.Length - 1)
                        End If
                        Ecrire_Commande_Micro(eleFichiers, "", strLigne)
                    End If
                End If
            End If
        Next

        strReste = String.Empty
        Do While intIndex < mtcText.Count - 1
            strReste = strReste & mtcText(intIndex).Value & ""
            intIndex += 1
        Loop
        ' The remainder element is always written, and is empty when nothing is left.
        Ecrire_Commande_Micro(eleLibrairie, "", strReste)

        Return True
    End Function

    ''' <summary>
    ''' Locates the module section three levels down and writes one command element per match. Each
    ''' has seven children: groups 4, 1, 2 and 5, then a fixed-text child, then groups 3 and 6, so
    ''' the child order differs from the group order.
    ''' </summary>
    Private Function Ecrire_Commande_Micro_Module(ByRef e As XmlElement) As Boolean
        Dim eleMode As XmlNode
        Dim eleCommande As XmlNode
        Dim rxRegex As Regex = New Regex("")
        Dim mtcText As MatchCollection = rxRegex.Matches(Contenu)

        eleMode = Trouver_Noeud(e.ChildNodes(1), "", True)
        eleMode = Trouver_Noeud(eleMode, "", True)
        eleMode = Trouver_Noeud(eleMode, "", True)

        For i As Integer = 0 To mtcText.Count - 1
            eleCommande = XMLDoc.CreateNode(XmlNodeType.Element, "", "")
            eleMode.AppendChild(eleCommande)
            Ecrire_Commande_Micro(eleCommande, "", mtcText(i).Groups(4).Value)
            Ecrire_Commande_Micro(eleCommande, "", mtcText(i).Groups(1).Value)
            Ecrire_Commande_Micro(eleCommande, "", mtcText(i).Groups(2).Value)
            Ecrire_Commande_Micro(eleCommande, "", mtcText(i).Groups(5).Value)
            Ecrire_Commande_Micro(eleCommande, "", "")
            Ecrire_Commande_Micro(eleCommande, "", mtcText(i).Groups(3).Value)
            Ecrire_Commande_Micro(eleCommande, "", mtcText(i).Groups(6).Value)
        Next

        Return True
    End Function

    ''' <summary>
    ''' Same shape as the module section but with eight children, from groups 4, 1, 2, 5, 6, 7, 8
    ''' and then 3.
    ''' </summary>
    Private Function Ecrire_Contenu_Micro_Setup(ByRef e As XmlElement) As Boolean
        Dim eleSetup As XmlNode
        Dim eleCommande As XmlNode
        Dim rxRegex As Regex = New Regex("")
        Dim mtcText As MatchCollection = rxRegex.Matches(Contenu)

        eleSetup = Trouver_Noeud(e.ChildNodes(1), "", True)
        eleSetup = Trouver_Noeud(eleSetup, "", True)
        eleSetup = Trouver_Noeud(eleSetup, "", True)

        For i As Integer = 0 To mtcText.Count - 1
            eleCommande = XMLDoc.CreateNode(XmlNodeType.Element, "", "")
            eleSetup.AppendChild(eleCommande)
            Ecrire_Commande_Micro(eleCommande, "", mtcText(i).Groups(4).Value)
            Ecrire_Commande_Micro(eleCommande, "", mtcText(i).Groups(1).Value)
            Ecrire_Commande_Micro(eleCommande, "", mtcText(i).Groups(2).Value)
            Ecrire_Commande_Micro(eleCommande, "", mtcText(i).Groups(5).Value)
            Ecrire_Commande_Micro(eleCommande, "", mtcText(i).Groups(6).Value)
            Ecrire_Commande_Micro(eleCommande, "", mtcText(i).Groups(7).Value)
            Ecrire_Commande_Micro(eleCommande, "", mtcText(i).Groups(8).Value)
            Ecrire_Commande_Micro(eleCommande, "", mtcText(i).Groups(3).Value)
        Next

        Return True
    End Function

    ''' <summary>
    ''' Runs four passes over the whole script, each with its own pattern for DEPENDANCE-LIBRAIRIE
    ''' entries. Each pass finds the same target node again, which Trouver_Noeud returns once it
    ''' exists, so all elements land under one parent. The passes are independent: an entry that
    ''' matches several patterns yields one element per matching pass.
    ''' </summary>
    Private Function Ecrire_Commande_Micro_Dependance_Librairie(ByRef e As XmlElement) As Boolean
        ' Dependance
        Dim eleMode As XmlNode
        Dim eleCommandeDependance As XmlNode
        Dim eleNewDependance As XmlNode

        ' Group 1 captures the literal keyword, so it is the same on every match; it is followed
        ' by two space-separated values, a word in angle brackets (group 4) and two further
        ' values. The (.+) groups stop at a line break because . does not match \n here, while
        ' each [\s\n\n] separator takes exactly one whitespace character, which may be a line
        ' break.
        Dim rxRegex As Regex = New Regex("\*(DEPENDANCE-LIBRAIRIE)\*\<[\s\n\n](.+) (.+)[\s\n\n]\<([\w\n\n]+)\>[\s\n\n](.+)\>[\s\n\n]\<[\s\n\n](.+)[\s\n\n]\>")
        Dim mtcText As MatchCollection = rxRegex.Matches(Contenu)
        eleMode = Trouver_Noeud(e.ChildNodes(1), "", True)
        eleMode = Trouver_Noeud(eleMode, "", True)
        eleCommandeDependance = Trouver_Noeud(eleMode, "", True)

        For i As Integer = 0 To mtcText.Count - 1
            ' Only entries whose bracketed word is Répertoire after trimming are written. For
            ' example, "*DEPENDANCE-LIBRAIRIE*< LibA 2.1 <Répertoire> C01> < P >" gives groups 2
            ' "LibA", 3 "2.1", 4 "Répertoire", 5 "C01" and 6 "P", so the element gets Version
            ' "2.1" and Code "C01".
            If mtcText(i).Groups(4).Value.Trim = "Répertoire" Then
                eleNewDependance = XMLDoc.CreateNode(XmlNodeType.Element, "", "")
                eleCommandeDependance.AppendChild(eleNewDependance)
                ' The first child always receives the keyword captured by group 1.
                Ecrire_Commande_Micro(eleNewDependance, "", mtcText(i).Groups(1).Value)
                Ecrire_Commande_Micro(eleNewDependance, "", mtcText(i).Groups(2).Value)
                Ecrire_Commande_Micro(eleNewDependance, "Version", mtcText(i).Groups(3).Value)
                Ecrire_Commande_Micro(eleNewDependance, "Code", mtcText(i).Groups(5).Value)
            End If
        Next


        ' The second pattern accepts optional semicolons or line breaks after the ">" that closes
        ' group 5, then at least one whitespace character, then a trailing value in group 6. The
        ' condition and the parameter parsing below use group 5, the value before that ">".
        rxRegex = New Regex("\*(DEPENDANCE-LIBRAIRIE)\*\<[\s\n\n](.+) (.+)[\s\n\n]\<([\w\n\n]+)\>[\s\n\n](.+)\>[\n\n;]*[\s\n\n]+(.+)")
        mtcText = rxRegex.Matches(Contenu)
        eleMode = Trouver_Noeud(e.ChildNodes(1), "", True)
        eleMode = Trouver_Noeud(eleMode, "", True)
        eleCommandeDependance = Trouver_Noeud(eleMode, "", True)
        For i As Integer = 0 To mtcText.Count - 1
            ' Entries whose group 5 is blank, or starts with <PARAMETRE>, produce nothing in this
            ' pass.
            If mtcText(i).Groups(4).Value.Trim = "Répertoire" AndAlso mtcText(i).Groups(5).Value.Trim.Length > 0 Then
                If Not mtcText(i).Groups(5).Value.Trim.StartsWith("<PARAMETRE>") Then
                    ' The first (.+) is greedy and . stops at a line break, so the split falls at
                    ' the last semicolon and the text yields at most one match: "<Prog;C02" gives
                    ' "Prog" and "C02", and "<A;B;C" gives "A;B" and "C".
                    rxRegex = New Regex("\<[\s\n\n]*(.+)[\n\n;]+(.+)")
                    Dim mtchParam As MatchCollection = rxRegex.Matches(mtcText(i).Groups(5).Value)
                    For j As Integer = 0 To mtchParam.Count - 1
                        ' Both parts must have non-blank text, otherwise no element is added.
                        If mtchParam(j).Groups(1).Value.Trim.Length > 0 AndAlso mtchParam(j).Groups(2).Value.Trim.Length > 0 Then
                            eleNewDependance = XMLDoc.CreateNode(XmlNodeType.Element, "", "")
                            eleCommandeDependance.AppendChild(eleNewDependance)
                            Ecrire_Commande_Micro(eleNewDependance, "", mtcText(i).Groups(1).Value)
                            Ecrire_Commande_Micro(eleNewDependance, "", mtcText(i).Groups(2).Value)
                            Ecrire_Commande_Micro(eleNewDependance, "Programme-Principal", mtchParam(j).Groups(1).Value)
                            Ecrire_Commande_Micro(eleNewDependance, "Code", mtchParam(j).Groups(2).Value)
                        End If
                    Next
                End If
            End If
        Next

        ' The third pattern stops after group 5, so it also matches entries written in the shorter
        ' form. Here the condition tests group 3, the second space-separated value, and the
        ' element takes groups 1, 2, 4 and 5.
        rxRegex = New Regex("\*(DEPENDANCE-LIBRAIRIE)\*\<[\s\n\n](.+) (.+)[\s\n\n]\<([\w\n\n]+)\>[\s\n\n](.+)")
        mtcText = rxRegex.Matches(Contenu)
        eleMode = Trouver_Noeud(e.ChildNodes(1), "", True)
        eleMode = Trouver_Noeud(eleMode, "", True)
        eleCommandeDependance = Trouver_Noeud(eleMode, "", True)
        For i As Integer = 0 To mtcText.Count - 1
            If mtcText(i).Groups(3).Value.Trim = "Répertoire" AndAlso mtcText(i).Groups(3).Value.Trim.Length > 0 Then
                If Not mtcText(i).Groups(3).Value.Trim.StartsWith("<PARAMETRE>") Then
                    eleNewDependance = XMLDoc.CreateNode(XmlNodeType.Element, "", "")
                    eleCommandeDependance.AppendChild(eleNewDependance)
                    Ecrire_Commande_Micro(eleNewDependance, "Programme-Principal", mtcText(i).Groups(1).Value)
                    Ecrire_Commande_Micro(eleNewDependance, "Version", mtcText(i).Groups(2).Value)
                    Ecrire_Commande_Micro(eleNewDependance, "Code", mtcText(i).Groups(4).Value)
                    Ecrire_Commande_Micro(eleNewDependance, "Parametre", mtcText(i).Groups(5).Value)
                End If
            End If
        Next

        ' The fourth pattern drops the final whitespace and closing ">", so group 6 runs to the
        ' end of its line. Each Répertoire entry gives an element with groups 1, 2, 5 and 6
        ' followed by two more children.
        rxRegex = New Regex("\*(DEPENDANCE-LIBRAIRIE)\*\<[\s\n\n](.+) (.+)[\s\n\n]\<([\w\n\n]+)\>[\s\n\n](.+)\>[\s\n\n]\<[\s\n\n](.+)")
        mtcText = rxRegex.Matches(Contenu)
        eleMode = Trouver_Noeud(e.ChildNodes(1), "", True)
        eleMode = Trouver_Noeud(eleMode, "", True)
        eleCommandeDependance = Trouver_Noeud(eleMode, "", True)
        For i As Integer = 0 To mtcText.Count - 1
            If mtcText(i).Groups(4).Value.Trim = "Répertoire" Then
                eleNewDependance = XMLDoc.CreateNode(XmlNodeType.Element, "", "")
                eleCommandeDependance.AppendChild(eleNewDependance)
                Ecrire_Commande_Micro(eleNewDependance, "Programme-Principal", mtcText(i).Groups(1).Value)
                Ecrire_Commande_Micro(eleNewDependance, "Version", mtcText(i).Groups(2).Value)
                Ecrire_Commande_Micro(eleNewDependance, "Parametre", mtcText(i).Groups(5).Value)
                Ecrire_Commande_Micro(eleNewDependance, "", mtcText(i).Groups(6).Value)
                Ecrire_Commande_Micro(eleNewDependance, "", "" & mtcText(i).Groups(7).Value)
                Ecrire_Commande_Micro(eleNewDependance, "", "")
            End If
        Next
        Return True
    End Function

    ''' <summary>
    ''' Locates the language section three levels down and writes one element per match, with groups
    ''' 1 to 3 as children in order.
    ''' </summary>
    Private Function Ecrire_Tags_Langue(ByRef e As XmlElement) As Boolean
        Dim eleLangue As XmlNode
        Dim eleTag As XmlNode
        Dim rxRegex As Regex = New Regex("")
        Dim mtcText As MatchCollection = rxRegex.Matches(Contenu)

        eleLangue = Trouver_Noeud(e.ChildNodes(1), "", True)
        eleLangue = Trouver_Noeud(eleLangue, "", True)
        eleLangue = Trouver_Noeud(eleLangue, "", True)

        For i As Integer = 0 To mtcText.Count - 1
            eleTag = XMLDoc.CreateNode(XmlNodeType.Element, "", "")
            eleLangue.AppendChild(eleTag)
            Ecrire_Commande_Micro(eleTag, "", mtcText(i).Groups(1).Value)
            Ecrire_Commande_Micro(eleTag, "", mtcText(i).Groups(2).Value)
            Ecrire_Commande_Micro(eleTag, "", mtcText(i).Groups(3).Value)
        Next

        Return True
    End Function

    ''' <summary>
    ''' Locates the toolbar section three levels down and writes one button element per match, with
    ''' groups 1 to 3 as children in order.
    ''' </summary>
    Private Function Ecrire_Contenu_Micro_ToolBar(ByRef e As XmlElement) As Boolean
        Dim eleToolBar As XmlNode
        Dim eleBouton As XmlNode
        Dim rxRegex As Regex = New Regex("")
        Dim mtcText As MatchCollection = rxRegex.Matches(Contenu)

        eleToolBar = Trouver_Noeud(e.ChildNodes(1), "", True)
        eleToolBar = Trouver_Noeud(eleToolBar, "", True)
        eleToolBar = Trouver_Noeud(eleToolBar, "", True)

        For i As Integer = 0 To mtcText.Count - 1
            eleBouton = XMLDoc.CreateNode(XmlNodeType.Element, "", "")
            eleToolBar.AppendChild(eleBouton)
            Ecrire_Commande_Micro(eleBouton, "", mtcText(i).Groups(1).Value)
            Ecrire_Commande_Micro(eleBouton, "", mtcText(i).Groups(2).Value)
            Ecrire_Commande_Micro(eleBouton, "", mtcText(i).Groups(3).Value)
        Next

        Return True
    End Function

    ''' <summary>
    ''' Locates the functions section two levels down and writes one element per match, with groups
    ''' 1 to 7 as its seven children in order.
    ''' </summary>
    Private Function Ecrire_Commande_Micro_Fonction(ByRef e As XmlElement) As Boolean
        Dim eleFonctions As XmlNode
        Dim eleFonction As XmlNode
        Dim rxRegex As Regex = New Regex("")
        Dim mtcText As MatchCollection = rxRegex.Matches(Contenu)

        eleFonctions = Trouver_Noeud(e.ChildNodes(1), "", True)
        eleFonctions = Trouver_Noeud(eleFonctions, "", True)

        For i As Integer = 0 To mtcText.Count - 1
            eleFonction = XMLDoc.CreateNode(XmlNodeType.Element, "", "")
            eleFonctions.AppendChild(eleFonction)
            Ecrire_Commande_Micro(eleFonction, "", mtcText(i).Groups(1).Value)
            Ecrire_Commande_Micro(eleFonction, "", mtcText(i).Groups(2).Value)
            Ecrire_Commande_Micro(eleFonction, "", mtcText(i).Groups(3).Value)
            Ecrire_Commande_Micro(eleFonction, "", mtcText(i).Groups(4).Value)
            Ecrire_Commande_Micro(eleFonction, "", mtcText(i).Groups(5).Value)
            Ecrire_Commande_Micro(eleFonction, "", mtcText(i).Groups(6).Value)
            Ecrire_Commande_Micro(eleFonction, "", mtcText(i).Groups(7).Value)
        Next

        Return True
    End Function

    ''' <summary>
    ''' Groups are written before elements and both go under the same node, so in document order
    ''' every group precedes every element.
    ''' </summary>
    Private Function Ecrire_Contenu_Micro_Tools(ByRef e As XmlElement) As Boolean
        If Not Ecrire_Contenu_Micro_Tools_Groupes(e) Then
            Return False
        End If
        If Not Ecrire_Contenu_Micro_Tools_Elements(e) Then
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Pads missing optional groups with fixed-text children placed first, so the captured values
    ''' always take the last positions. Only group 1 gives two fixed children and then group 1;
    ''' groups 1 and 2 give one fixed child and then groups 1 and 2.
    ''' </summary>
    Private Function Ecrire_Contenu_Micro_Tools_Groupes(ByRef e As XmlElement) As Boolean
        Dim eleTools As XmlNode
        Dim eleGroupe As XmlNode
        Dim rxRegex As Regex = New Regex("")
        Dim mtcText As MatchCollection = rxRegex.Matches(Contenu)

        eleTools = Trouver_Noeud(e.ChildNodes(1), "", True)
        eleTools = Trouver_Noeud(eleTools, "", True)

        For i As Integer = 0 To mtcText.Count - 1
            eleGroupe = XMLDoc.CreateNode(XmlNodeType.Element, "", "")
            eleTools.AppendChild(eleGroupe)
            ' The branch depends only on lengths: when group 3 has text, groups 1 to 3 are written
            ' as captured even if group 2 is empty.
            If mtcText(i).Groups(3).Length = 0 Then
                If mtcText(i).Groups(2).Length = 0 Then
                    Ecrire_Commande_Micro(eleGroupe, "", "")
                    Ecrire_Commande_Micro(eleGroupe, "", "")
                    Ecrire_Commande_Micro(eleGroupe, "", mtcText(i).Groups(1).Value)
                Else
                    Ecrire_Commande_Micro(eleGroupe, "", "")
                    Ecrire_Commande_Micro(eleGroupe, "", mtcText(i).Groups(1).Value)
                    Ecrire_Commande_Micro(eleGroupe, "", mtcText(i).Groups(2).Value)
                End If
            Else
                Ecrire_Commande_Micro(eleGroupe, "", mtcText(i).Groups(1).Value)
                Ecrire_Commande_Micro(eleGroupe, "", mtcText(i).Groups(2).Value)
                Ecrire_Commande_Micro(eleGroupe, "", mtcText(i).Groups(3).Value)
            End If
        Next

        Return True
    End Function

    Private Function Ecrire_Contenu_Micro_Tools_Elements(ByRef e As XmlElement) As Boolean
        Dim eleTools As XmlNode
        Dim eleElement As XmlNode
        Dim rxRegex As Regex = New Regex("")
        Dim mtcText As MatchCollection = rxRegex.Matches(Contenu)

        eleTools = Trouver_Noeud(e.ChildNodes(1), "", True)
        eleTools = Trouver_Noeud(eleTools, "", True)

        For i As Integer = 0 To mtcText.Count - 1
            eleElement = XMLDoc.CreateNode(XmlNodeType.Element, "", "")
            eleTools.AppendChild(eleElement)
            Ecrire_Commande_Micro(eleElement, "", mtcText(i).Groups(1).Value)
            Ecrire_Commande_Micro(eleElement, "", mtcText(i).Groups(2).Value)
            Ecrire_Commande_Micro(eleElement, "", mtcText(i).Groups(3).Value)
            Ecrire_Commande_Micro(eleElement, "", mtcText(i).Groups(4).Value)
        Next

        Return True
    End Function

    ''' <summary>
    ''' Locates the list section two levels down and writes one element per match. When group 2 is
    ''' empty, a fixed-text child comes before group 1, so the captured value always sits in the
    ''' second position.
    ''' </summary>
    Private Function Ecrire_Contenu_Micro_Liste(ByRef e As XmlElement) As Boolean
        Dim eleListe As XmlNode
        Dim eleElement As XmlNode
        Dim rxRegex As Regex = New Regex("")
        Dim mtcText As MatchCollection = rxRegex.Matches(Contenu)

        eleListe = Trouver_Noeud(e.ChildNodes(1), "", True)
        eleListe = Trouver_Noeud(eleListe, "", True)

        For i As Integer = 0 To mtcText.Count - 1
            eleElement = XMLDoc.CreateNode(XmlNodeType.Element, "", "")
            eleListe.AppendChild(eleElement)
            If mtcText(i).Groups(2).Length = 0 Then
                Ecrire_Commande_Micro(eleElement, "", "")
                Ecrire_Commande_Micro(eleElement, "", mtcText(i).Groups(1).Value)
            Else
                Ecrire_Commande_Micro(eleElement, "", mtcText(i).Groups(1).Value)
                Ecrire_Commande_Micro(eleElement, "", mtcText(i).Groups(2).Value)
            End If
        Next

        Return True
    End Function

    ''' <summary>
    ''' Returns the first child of eleParent whose Name equals strNom. If there is none, it appends
    ''' and returns a new element when blnCreer is True, or returns Nothing when it is False.
    ''' Repeated calls with True return the same node, so each section is created once and then
    ''' shared.
    ''' </summary>
    Private Function Trouver_Noeud(eleParent As XmlNode, strNom As String, Optional blnCreer As Boolean = True) As XmlNode
        Dim eleNoeud As XmlElement = Nothing

        ' A Nothing parent gives Nothing, so a chain of lookups with blnCreer False ends in
        ' Nothing as soon as one level is missing instead of throwing; Verifier_Resultat relies on
        ' this.
        If eleParent Is Nothing Then
            Return Nothing
        End If

        For Each eleEnfant As XmlNode In eleParent.ChildNodes
            If eleEnfant.Name = strNom Then
                eleNoeud = eleEnfant
                Return eleNoeud
            End If
        Next

        If blnCreer Then
            eleNoeud = XMLDoc.CreateNode(XmlNodeType.Element, strNom.Trim, "")
            eleParent.AppendChild(eleNoeud)
            Return eleNoeud
        End If

        Return Nothing
    End Function

    ''' <summary>
    ''' Runs three count checks. Each compares the number of pattern matches in the script text with
    ''' the total number of children under a set of output sections, and adds one message to
    ''' lstErreurs. All three checks always run.
    ''' </summary>
    Private Function Verifier_Resultat(ByRef e As XmlElement) As Boolean
        Dim eleNoeud As XmlNode
        Dim eleSection As XmlNode
        Dim intAttendus As Integer
        Dim intEcrits As Integer
        Dim intAttendusFinal As Integer
        Dim mtcText As MatchCollection
        Dim rxRegex As Regex
        Dim strMessage As String
        Dim blnRetour As Boolean = True

        ' Cleared so that messages from an earlier Parse on the same instance are not reported
        ' again.
        lstErreurs.Clear()
        rxRegex = New Regex("")
        mtcText = rxRegex.Matches(Contenu)
        intAttendus = mtcText.Count
        intEcrits = 0
        ' Lookups pass False so verification never adds nodes, and a missing section adds zero.
        ' For example, 5 expected against sections holding 2, 3 and none totals 5 and passes.
        eleSection = Trouver_Noeud(e.ChildNodes(1), "", False)
        eleNoeud = Trouver_Noeud(eleSection, "", False)
        If eleNoeud IsNot Nothing Then
            intEcrits += eleNoeud.ChildNodes.Count
        End If
        eleNoeud = Trouver_Noeud(eleSection, "", False)
        If eleNoeud IsNot Nothing Then
            intEcrits += eleNoeud.ChildNodes.Count
        End If
        eleNoeud = Trouver_Noeud(eleSection, "", False)
        If eleNoeud IsNot Nothing Then
            intEcrits += eleNoeud.ChildNodes.Count
        End If
        eleNoeud = Trouver_Noeud(eleSection, "", False)
        If eleNoeud IsNot Nothing Then
            intEcrits += eleNoeud.ChildNodes.Count
        End If
        ' The message template depends on whether the script had any match at all.
        If intAttendus > 0 Then
            strMessage = String.Format("", intAttendus, intEcrits)
        Else
            strMessage = String.Format("")
        End If
        If intAttendus <> intEcrits Then
            blnRetour = False
        End If
        lstErreurs.Add(strMessage)

        ' The second check counts eight sections one level deeper and compares their total
        ' directly with mtcText.Count.
        rxRegex = New Regex("")
        mtcText = rxRegex.Matches(Contenu)
        intEcrits = 0
        eleSection = Trouver_Noeud(e.ChildNodes(1), "", False)
        eleSection = Trouver_Noeud(eleSection, "", False)
        eleNoeud = Trouver_Noeud(eleSection, "", False)
        If eleNoeud IsNot Nothing Then
            intEcrits += eleNoeud.ChildNodes.Count
        End If
        eleNoeud = Trouver_Noeud(eleSection, "", False)
        If eleNoeud IsNot Nothing Then
            intEcrits += eleNoeud.ChildNodes.Count
        End If
        eleNoeud = Trouver_Noeud(eleSection, "", False)
        If eleNoeud IsNot Nothing Then
            intEcrits += eleNoeud.ChildNodes.Count
        End If
        eleNoeud = Trouver_Noeud(eleSection, "", False)
        If eleNoeud IsNot Nothing Then
            intEcrits += eleNoeud.ChildNodes.Count
        End If
        eleNoeud = Trouver_Noeud(eleSection, "", False)
        If eleNoeud IsNot Nothing Then
            intEcrits += eleNoeud.ChildNodes.Count
        End If
        eleNoeud = Trouver_Noeud(eleSection, "", False)
        If eleNoeud IsNot Nothing Then
            intEcrits += eleNoeud.ChildNodes.Count
        End If
        eleNoeud = Trouver_Noeud(eleSection, "", False)
        If eleNoeud IsNot Nothing Then
            intEcrits += eleNoeud.ChildNodes.Count
        End If
        eleNoeud = Trouver_Noeud(eleSection, "", False)
        If eleNoeud IsNot Nothing Then
            intEcrits += eleNoeud.ChildNodes.Count
        End If
        If eleNoeud IsNot Nothing Then
            strMessage = String.Format("", mtcText.Count, intEcrits)
        Else
            strMessage = String.Format("")
        End If
        If intEcrits <> mtcText.Count Then
            blnRetour = False
        End If
        lstErreurs.Add(strMessage)

        ' The third check follows the first: four sections under the shared section, with its own
        ' pattern, and intAttendusFinal holding its expected count.
        rxRegex = New Regex("")
        mtcText = rxRegex.Matches(Contenu)
        intAttendusFinal = mtcText.Count
        intEcrits = 0
        eleSection = Trouver_Noeud(e.ChildNodes(1), "", False)
        eleNoeud = Trouver_Noeud(eleSection, "", False)
        If eleNoeud IsNot Nothing Then
            intEcrits += eleNoeud.ChildNodes.Count
        End If
        eleNoeud = Trouver_Noeud(eleSection, "", False)
        If eleNoeud IsNot Nothing Then
            intEcrits += eleNoeud.ChildNodes.Count
        End If
        eleNoeud = Trouver_Noeud(eleSection, "", False)
        If eleNoeud IsNot Nothing Then
            intEcrits += eleNoeud.ChildNodes.Count
        End If
        eleNoeud = Trouver_Noeud(eleSection, "", False)
        If eleNoeud IsNot Nothing Then
            intEcrits += eleNoeud.ChildNodes.Count
        End If
        If intAttendusFinal > 0 Then
            strMessage = String.Format("", intAttendusFinal, intEcrits)
        Else
            strMessage = String.Format("")
        End If
        If intAttendusFinal <> intEcrits Then
            blnRetour = False
        End If
        lstErreurs.Add(strMessage)

        ' False when any of the three counts differed; lstErreurs holds all three messages either
        ' way.
        Return blnRetour
    End Function

End Class
