Imports System.Globalization
Imports System.Reflection
Imports System.Text.RegularExpressions

''' <summary>
''' Texts of the user interface in the application's language. Each call carries its own texts:
''' GetText(resource id, key, text, parameters) when the second argument is a key (one word, such
''' as "_#0123"), GetText(resource id, French text, English text, parameters) when it is a
''' sentence. No language file is shipped, so the text is taken from the call itself: the one of
''' the current language for a French/English pair, the given text otherwise. Parameters fill
''' %1..%9 and {0}..{9}; "%/" is a line break.
''' </summary>
Public Class ClaLocalisation

    Public Sub New()
        Language = f_Langue_Systeme()
    End Sub

    ''' <summary>The language of the system; English when the system has none (invariant culture).</summary>
    Private Shared Function f_Langue_Systeme() As String
        Dim l_Langue As String = CultureInfo.CurrentUICulture.TwoLetterISOLanguageName
        Return If(l_Langue = "iv", "en", l_Langue)
    End Function

    ''' <summary>Two-letter code of the language of the texts ("fr", "en"...).</summary>
    Public Property Language As String

    ''' <summary>Date formats of the language.</summary>
    Public ReadOnly Property DateTimeInfo As DateTimeFormatInfo
        Get
            Return f_Culture().DateTimeFormat
        End Get
    End Property

    Private Function f_Culture() As CultureInfo
        Try
            Return CultureInfo.GetCultureInfo(Language)
        Catch
            Return CultureInfo.CurrentCulture
        End Try
    End Function

    ''' <summary>
    ''' Reads the language chosen in the user's settings (section Commutateurs, key Language);
    ''' without a valid choice, the language of the system. False when the settings could not be read.
    ''' </summary>
    Public Function ReadLanguage() As Boolean
        Dim l_Langue As String = ""
        Dim l_Ok As Boolean = True
        Try
            Dim l_Settings As New claXmlIniManager()
            l_Settings.Load_UserFolderGlobal()
            l_Langue = l_Settings.GetValue("Commutateurs", "Language", "").Trim()
        Catch
            l_Ok = False
        End Try
        Try
            Language = CultureInfo.GetCultureInfo(l_Langue).TwoLetterISOLanguageName
        Catch
            Language = ""
        End Try
        If Language = "" OrElse Language = "iv" Then Language = f_Langue_Systeme()
        Return l_Ok
    End Function

    ' Registers the translations of a part (its resource id, title and description). No
    ' language file is shipped, so there is nothing to load: the calls keep their own texts.
    Public Sub AddRessource(ByVal p_IdRes As Integer, ByVal p_Titre As String, ByVal p_Description As String, ByRef p_Assemblies As Assembly())
    End Sub

    ''' <summary>A key without its text: the key itself.</summary>
    Public Function GetText(ByVal p_IdRes As Integer, ByVal p_Cle As String) As String
        Return If(p_Cle, "")
    End Function

    ''' <summary>See the class: a key and its text, or a French and an English text, then the parameters.</summary>
    Public Function GetText(ByVal p_IdRes As Integer, ByVal p_Cle As String, ByVal p_Texte As String, ByVal ParamArray p_Parametres() As Object) As String
        Dim l_Texte As String
        If p_Cle IsNot Nothing AndAlso p_Cle.Trim().Contains(" ") Then
            ' A French text and its English translation.
            l_Texte = If(Language = "fr" OrElse String.IsNullOrEmpty(p_Texte), p_Cle, p_Texte)
        Else
            l_Texte = If(String.IsNullOrEmpty(p_Texte), If(p_Cle, ""), p_Texte)
        End If
        Return f_Remplir(l_Texte, p_Parametres)
    End Function

    ''' <summary>A numbered key and its text.</summary>
    Public Function GetText(ByVal p_IdRes As Integer, ByVal p_Cle As Integer, ByVal p_Texte As String, ByVal ParamArray p_Parametres() As Object) As String
        Return f_Remplir(If(p_Texte, ""), p_Parametres)
    End Function

    ' A domain key (eLocal) and its text.
    Public Function GetText(ByVal p_IdRes As Integer, ByVal p_Cle As eLocal, ByVal p_Texte As String, ByVal ParamArray p_Parametres() As Object) As String
        Return f_Remplir(If(p_Texte, ""), p_Parametres)
    End Function

    Private Shared Function f_Remplir(ByVal p_Texte As String, ByVal p_Parametres() As Object) As String
        Dim l_Texte As String = p_Texte.Replace("%/", Environment.NewLine)
        If p_Parametres Is Nothing OrElse p_Parametres.Length = 0 Then Return l_Texte
        Return Regex.Replace(l_Texte, "%([1-9])|\{([0-9])\}",
            Function(m)
                Dim n As Integer = If(m.Groups(1).Success, CInt(m.Groups(1).Value) - 1, CInt(m.Groups(2).Value))
                Return If(n < p_Parametres.Length, Convert.ToString(p_Parametres(n)), m.Value)
            End Function)
    End Function

    ''' <summary>A value formatted in the language ("DATE": short date).</summary>
    Public Function Format(ByVal p_Valeur As Object, ByVal p_Format As String) As String
        If p_Format = "DATE" Then p_Format = "d"
        Dim l_Valeur As IFormattable = TryCast(p_Valeur, IFormattable)
        Return If(l_Valeur Is Nothing, Convert.ToString(p_Valeur), l_Valeur.ToString(p_Format, f_Culture()))
    End Function

End Class
