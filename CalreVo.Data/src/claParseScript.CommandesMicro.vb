Imports System.Text.RegularExpressions
Imports System.Xml

Partial Public Class claParseScript

    ''' <summary>
    ''' Ajoute sous le noeud un élément portant le nom et le texte donnés, et le retourne
    ''' </summary>
    Private Function Ecrire_Commande_Micro(ByVal eleParent As XmlNode, ByVal strNom As String, ByVal strValeur As String) As XmlNode
        ' Creates an element with the given name and no namespace in XMLDoc, sets its text,
        ' appends it as the last child and returns it so callers can nest further elements under
        ' it. XMLDoc must already have been built by Prendre_Sortie.
        Dim eleNoeud As XmlNode = XMLDoc.CreateNode(XmlNodeType.Element, strNom, "")

        eleNoeud.InnerText = strValeur
        eleParent.AppendChild(eleNoeud)
        Return eleNoeud
    End Function

    ''' <summary>
    ''' Ecrit dans l'entête la version lue dans le script
    ''' </summary>
    Private Function Ecrire_Commande_Micro_Entete(ByRef e As XmlElement) As Boolean
        ' The root's first child is the header element built by Prendre_Sortie, so the version
        ' values follow the header fields written there.
        Return Ecrire_Commande_Micro_Version(Contenu, e.ChildNodes(0))
    End Function

    Private Function Ecrire_Commande_Micro_Programme_Principal(ByRef e As XmlElement) As Boolean
        Dim elePrincipal As XmlNode
        Dim rxRegex As Regex = New Regex("")
        Dim mtcText As MatchCollection = rxRegex.Matches(Contenu)

        ' The lookup creates the section on first use. Each match then adds two children, from
        ' groups 1 and 2, in match order.
        elePrincipal = Trouver_Noeud(e.ChildNodes(1), "", True)

        For i As Integer = 0 To mtcText.Count - 1
            Ecrire_Commande_Micro(elePrincipal, "", mtcText(i).Groups(1).Value)
            Ecrire_Commande_Micro(elePrincipal, "", mtcText(i).Groups(2).Value)
        Next

        Return True
    End Function

    Private Function Ecrire_Commande_Micro_Commentaire(ByRef e As XmlElement) As Boolean
        Dim eleCommentaires As XmlNode
        Dim rxRegex As Regex = New Regex("")
        Dim mtcText As MatchCollection = rxRegex.Matches(Contenu)

        eleCommentaires = Trouver_Noeud(e.ChildNodes(1), "", True)

        For i As Integer = 0 To mtcText.Count - 1
            ' Only group 1 of each match is kept, giving one child per comment.
            Ecrire_Commande_Micro(eleCommentaires, "", mtcText(i).Groups(1).Value)
        Next

        Return True
    End Function

End Class
