Imports System.IO
Imports System.Text
Imports System.Xml
Imports System.Xml.Serialization

''' <summary>
''' Turns an object into XML text and back (XmlSerializer), for the documents stored as text in
''' the database. An XmlDocument is written and read as it is.
''' </summary>
Public Class claXmlStream

    Private _Texte As String = ""

    ''' <summary>The XML text of the object.</summary>
    Public Function Serialiser_brut(ByVal p_Objet As Object) As String
        Dim l_Doc As XmlDocument = TryCast(p_Objet, XmlDocument)
        If l_Doc IsNot Nothing Then
            _Texte = l_Doc.OuterXml
        Else
            Using l_Ecrivain As New StringWriter()
                Dim l_Serializer As New XmlSerializer(p_Objet.GetType())
                l_Serializer.Serialize(l_Ecrivain, p_Objet)
                _Texte = l_Ecrivain.ToString()
            End Using
        End If
        Return _Texte
    End Function

    ''' <summary>
    ''' Reads the XML text into p_Objet: an XmlDocument is loaded with it, any other object is
    ''' replaced by a new one of its type read from the text.
    ''' </summary>
    Public Sub Deserialiser(ByVal p_Serial As String, ByRef p_Objet As Object)
        _Texte = p_Serial
        Dim l_Doc As XmlDocument = TryCast(p_Objet, XmlDocument)
        If l_Doc IsNot Nothing Then
            l_Doc.LoadXml(p_Serial)
        Else
            Using l_Lecteur As New StringReader(p_Serial)
                p_Objet = New XmlSerializer(p_Objet.GetType()).Deserialize(l_Lecteur)
            End Using
        End If
    End Sub

    ''' <summary>The last XML text written or read, indented.</summary>
    Public Function ToText() As String
        If String.IsNullOrWhiteSpace(_Texte) Then Return ""
        Dim l_Doc As New XmlDocument()
        l_Doc.LoadXml(_Texte)
        Dim l_Sb As New StringBuilder()
        Using l_Ecrivain As XmlWriter = XmlWriter.Create(l_Sb, New XmlWriterSettings With {.Indent = True})
            l_Doc.Save(l_Ecrivain)
        End Using
        Return l_Sb.ToString()
    End Function

End Class
