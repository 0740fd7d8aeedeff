Imports System.IO
Imports System.Security.Cryptography
Imports System.Security.Cryptography.Xml
Imports System.Text
Imports System.Xml

''' <summary>
''' AES encryption of strings (as Base64) and of XML elements (XML Encryption), with a key and an
''' initialisation vector derived (PBKDF2) from the password and the salt given by the caller.
''' </summary>
Public Class ClaCryptographie

    Private ReadOnly _Cle As Byte()
    Private ReadOnly _IV As Byte()

    Public ReadOnly Property ChaineEncryptee As String = ""
    Public ReadOnly Property ChaineDecryptee As String = ""
    Public ReadOnly Property ErrorMsg As String = ""

    Public Sub New(ByVal p_MotDePasse As String, ByVal p_Sel As String)
        ' PBKDF2 needs a salt of at least 8 bytes.
        Dim l_Sel As Byte() = Encoding.UTF8.GetBytes(If(p_Sel, "").PadRight(8, "_"c))
        Using l_Derivation As New Rfc2898DeriveBytes(If(p_MotDePasse, ""), l_Sel, 1000)
            _Cle = l_Derivation.GetBytes(32)
            _IV = l_Derivation.GetBytes(16)
        End Using
    End Sub

    Private Function f_Aes() As Aes
        Dim l_Aes As Aes = Aes.Create()
        l_Aes.Key = _Cle
        l_Aes.IV = _IV
        Return l_Aes
    End Function

    ''' <summary>Encrypts p_Chaine into ChaineEncryptee; False (and ErrorMsg) on failure.</summary>
    Public Function EncrypteChaine(ByVal p_Chaine As String) As Boolean
        Try
            Using l_Aes As Aes = f_Aes(), l_Crypteur As ICryptoTransform = l_Aes.CreateEncryptor()
                Dim l_Octets As Byte() = Encoding.UTF8.GetBytes(If(p_Chaine, ""))
                _ChaineEncryptee = Convert.ToBase64String(l_Crypteur.TransformFinalBlock(l_Octets, 0, l_Octets.Length))
            End Using
            Return True
        Catch ex As Exception
            _ErrorMsg = ex.Message
            Return False
        End Try
    End Function

    ''' <summary>Decrypts p_Chaine into ChaineDecryptee; False when it is not a text encrypted with these keys.</summary>
    Public Function DecrypteChaine(ByVal p_Chaine As String) As Boolean
        Try
            Using l_Aes As Aes = f_Aes(), l_Decrypteur As ICryptoTransform = l_Aes.CreateDecryptor()
                Dim l_Octets As Byte() = Convert.FromBase64String(If(p_Chaine, ""))
                _ChaineDecryptee = Encoding.UTF8.GetString(l_Decrypteur.TransformFinalBlock(l_Octets, 0, l_Octets.Length))
            End Using
            Return True
        Catch ex As Exception
            _ErrorMsg = ex.Message
            Return False
        End Try
    End Function

    ''' <summary>Replaces, in the document, each element named p_NomElement by its encrypted form.</summary>
    Public Sub EncrypteXMLElement(ByVal p_Document As XmlDocument, ByVal p_NomElement As String)
        Using l_Aes As Aes = f_Aes()
            For Each l_Element As XmlElement In p_Document.GetElementsByTagName(p_NomElement).Cast(Of XmlElement).ToList()
                Dim l_Donnees As New EncryptedData With {
                    .Type = EncryptedXml.XmlEncElementUrl,
                    .EncryptionMethod = New EncryptionMethod(EncryptedXml.XmlEncAES256Url)}
                l_Donnees.CipherData.CipherValue = New EncryptedXml().EncryptData(l_Element, l_Aes, False)
                EncryptedXml.ReplaceElement(l_Element, l_Donnees, False)
            Next
        End Using
    End Sub

    ''' <summary>Replaces, in the document, each element encrypted by EncrypteXMLElement with the same keys by its plain form.</summary>
    Public Sub DecrypteXMLElement(ByVal p_Document As XmlDocument)
        Dim l_Xml As New EncryptedXml(p_Document)
        Using l_Aes As Aes = f_Aes()
            For Each l_Element As XmlElement In p_Document.GetElementsByTagName("EncryptedData", EncryptedXml.XmlEncNamespaceUrl).Cast(Of XmlElement).ToList()
                Dim l_Donnees As New EncryptedData()
                l_Donnees.LoadXml(l_Element)
                l_Xml.ReplaceData(l_Element, l_Xml.DecryptData(l_Donnees, l_Aes))
            Next
        End Using
    End Sub

End Class
