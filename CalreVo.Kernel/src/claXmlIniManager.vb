Imports System.IO
Imports System.Xml

''' <summary>
''' A settings document organised like an INI file (sections of keyed values), kept as XML:
''' in the user's application-data folder (Load/Init_UserFolderGlobal), in the machine's common
''' folder (Load_CommonFolder), in a chosen file (Init_ThisPath) or as a string stored in the
''' database (Serialiser/Deserialiser). Besides values, a section holds triplets (a key with two
''' values), named dictionaries (SetData) and a list of dictionaries (SetDataInSection).
''' </summary>
Public Class claXmlIniManager

    Private Const c_Racine As String = "Settings"
    Private Const c_Fichier_Utilisateur As String = "UserGlobalSettings.xml"
    Private Const c_Fichier_Commun As String = "GlobalSettings.xml"

    Private _Doc As XmlDocument
    Private _Chemin As String = ""

    Public Sub New()
        Initialiser()
    End Sub

    ''' <summary>The user's folder of the application (created when missing).</summary>
    Public Shared Function Get_UserAppData_Path() As String
        Dim l_Chemin As String = f_Dossier(Environment.SpecialFolder.ApplicationData)
        Directory.CreateDirectory(l_Chemin)
        Return l_Chemin
    End Function

    Private Shared Function f_Dossier(ByVal p_Dossier As Environment.SpecialFolder) As String
        Return Path.Combine(Environment.GetFolderPath(p_Dossier), "CalreVo", "ReflexClient")
    End Function

#Region "Document"

    ''' <summary>An empty document, not tied to a file.</summary>
    Public Sub Initialiser()
        _Doc = New XmlDocument()
        _Doc.AppendChild(_Doc.CreateElement(c_Racine))
        _Chemin = ""
    End Sub

    ''' <summary>An empty document that Save writes to p_Chemin.</summary>
    Public Sub Init_ThisPath(ByVal p_Chemin As String)
        Initialiser()
        _Chemin = p_Chemin
    End Sub

    Public Sub Init_UserFolderGlobal()
        Init_ThisPath(Path.Combine(Get_UserAppData_Path(), c_Fichier_Utilisateur))
    End Sub

    ''' <summary>Loads the user's settings file (empty when it does not exist yet).</summary>
    Public Sub Load_UserFolderGlobal()
        f_Charger(Path.Combine(Get_UserAppData_Path(), c_Fichier_Utilisateur))
    End Sub

    ''' <summary>Loads the settings file shared by the users of the machine (empty when missing).</summary>
    Public Sub Load_CommonFolder()
        f_Charger(Path.Combine(f_Dossier(Environment.SpecialFolder.CommonApplicationData), c_Fichier_Commun))
    End Sub

    Private Sub f_Charger(ByVal p_Chemin As String)
        Init_ThisPath(p_Chemin)
        If File.Exists(p_Chemin) Then _Doc.Load(p_Chemin)
    End Sub

    ''' <summary>Writes the document to its file; a document not tied to a file is not written.</summary>
    Public Sub Save()
        If String.IsNullOrEmpty(_Chemin) Then Exit Sub
        Dim l_Dossier As String = Path.GetDirectoryName(Path.GetFullPath(_Chemin))
        If Not String.IsNullOrEmpty(l_Dossier) Then Directory.CreateDirectory(l_Dossier)
        _Doc.Save(_Chemin)
    End Sub

    Public Function Serialiser() As String
        Return _Doc.OuterXml
    End Function

    ''' <summary>Replaces the document by the serialised one (an empty string gives an empty document).</summary>
    Public Sub Deserialiser(ByVal p_Serial As String)
        Dim l_Chemin As String = _Chemin
        Initialiser()
        _Chemin = l_Chemin
        If Not String.IsNullOrWhiteSpace(p_Serial) Then _Doc.LoadXml(p_Serial)
    End Sub

#End Region

#Region "Sections"

    Private Function f_Section(ByVal p_Section As String, ByVal p_Creer As Boolean) As XmlElement
        For Each l_Node As XmlElement In _Doc.DocumentElement.SelectNodes("Section")
            If l_Node.GetAttribute("Name") = p_Section Then Return l_Node
        Next
        If Not p_Creer Then Return Nothing
        Dim l_Section As XmlElement = _Doc.CreateElement("Section")
        l_Section.SetAttribute("Name", p_Section)
        _Doc.DocumentElement.AppendChild(l_Section)
        Return l_Section
    End Function

    Private Function f_Enfants(ByVal p_Section As String, ByVal p_Type As String) As List(Of XmlElement)
        Dim l_Section As XmlElement = f_Section(p_Section, False)
        If l_Section Is Nothing Then Return New List(Of XmlElement)
        Return l_Section.SelectNodes(p_Type).Cast(Of XmlElement).ToList()
    End Function

    Private Function f_Item(ByVal p_Section As String, ByVal p_Cle As String, ByVal p_Creer As Boolean) As XmlElement
        Dim l_Item As XmlElement = f_Enfants(p_Section, "Item").FirstOrDefault(Function(e) e.GetAttribute("Key") = p_Cle)
        If l_Item Is Nothing AndAlso p_Creer Then
            l_Item = _Doc.CreateElement("Item")
            l_Item.SetAttribute("Key", p_Cle)
            f_Section(p_Section, True).AppendChild(l_Item)
        End If
        Return l_Item
    End Function

    Public Sub DeleteSection(ByVal p_Section As String)
        Dim l_Section As XmlElement = f_Section(p_Section, False)
        If l_Section IsNot Nothing Then _Doc.DocumentElement.RemoveChild(l_Section)
    End Sub

#End Region

#Region "Values and triplets"

    Public Function GetValue(ByVal p_Section As String, ByVal p_Cle As String, ByVal p_Defaut As String) As String
        Dim l_Item As XmlElement = f_Item(p_Section, p_Cle, False)
        Return If(l_Item Is Nothing, p_Defaut, l_Item.GetAttribute("Value"))
    End Function

    Public Sub SetValue(ByVal p_Section As String, ByVal p_Cle As String, ByVal p_Valeur As String)
        f_Item(p_Section, p_Cle, True).SetAttribute("Value", If(p_Valeur, ""))
    End Sub

    Public Function KeyExists(ByVal p_Section As String, ByVal p_Cle As String) As Boolean
        Return f_Item(p_Section, p_Cle, False) IsNot Nothing
    End Function

    ''' <summary>A key with two values (a name and a value).</summary>
    Public Sub SetTriplet(ByVal p_Section As String, ByVal p_Cle As String, ByVal p_Valeur1 As String, ByVal p_Valeur2 As String)
        Dim l_Item As XmlElement = f_Item(p_Section, p_Cle, True)
        l_Item.SetAttribute("Value", If(p_Valeur1, ""))
        l_Item.SetAttribute("Value2", If(p_Valeur2, ""))
    End Sub

    ''' <summary>The two values of a triplet ({"", ""} when the key is missing).</summary>
    Public Function GetTriplet(ByVal p_Section As String, ByVal p_Cle As String) As String()
        Dim l_Item As XmlElement = f_Item(p_Section, p_Cle, False)
        If l_Item Is Nothing Then Return New String() {"", ""}
        Return New String() {l_Item.GetAttribute("Value"), l_Item.GetAttribute("Value2")}
    End Function

    Public Function GetKeysInSection(ByVal p_Section As String) As ArrayList
        Return New ArrayList(f_Enfants(p_Section, "Item").Select(Function(e) e.GetAttribute("Key")).ToList())
    End Function

    Public Function GetDictionaryOfItemsInSection(ByVal p_Section As String) As Dictionary(Of String, String)
        Dim l_Dic As New Dictionary(Of String, String)
        For Each l_Item As XmlElement In f_Enfants(p_Section, "Item")
            l_Dic(l_Item.GetAttribute("Key")) = l_Item.GetAttribute("Value")
        Next
        Return l_Dic
    End Function

    ''' <summary>The values of the section, in order.</summary>
    Public Function GetValuesInSection(ByVal p_Section As String) As ArrayList
        Return New ArrayList(f_Enfants(p_Section, "Item").Select(Function(e) e.GetAttribute("Value")).ToList())
    End Function

    ''' <summary>Stores a list of values in the section, keyed by their position.</summary>
    Public Sub SetValuesInSection(ByVal p_Section As String, ByVal p_Valeurs As IEnumerable(Of String))
        Dim i As Integer = 0
        For Each l_Valeur As String In p_Valeurs
            SetValue(p_Section, i.ToString(), l_Valeur)
            i += 1
        Next
    End Sub

#End Region

#Region "Dictionaries"

    Private Function f_Lire(ByVal p_Element As XmlElement) As Dictionary(Of String, String)
        Dim l_Dic As New Dictionary(Of String, String)
        For Each l_Entree As XmlElement In p_Element.SelectNodes("Entry")
            l_Dic(l_Entree.GetAttribute("Key")) = l_Entree.GetAttribute("Value")
        Next
        Return l_Dic
    End Function

    Private Function f_Ecrire(ByVal p_Nom As String, ByVal p_Dic As IDictionary(Of String, String)) As XmlElement
        Dim l_Element As XmlElement = _Doc.CreateElement(p_Nom)
        If p_Dic IsNot Nothing Then
            For Each l_Paire In p_Dic
                Dim l_Entree As XmlElement = _Doc.CreateElement("Entry")
                l_Entree.SetAttribute("Key", l_Paire.Key)
                l_Entree.SetAttribute("Value", If(l_Paire.Value, ""))
                l_Element.AppendChild(l_Entree)
            Next
        End If
        Return l_Element
    End Function

    ''' <summary>The named dictionary of the section (empty when missing).</summary>
    Public Function GetData(ByVal p_Section As String, ByVal p_Nom As String) As Dictionary(Of String, String)
        Dim l_Data As XmlElement = f_Enfants(p_Section, "Data").FirstOrDefault(Function(e) e.GetAttribute("Name") = p_Nom)
        Return If(l_Data Is Nothing, New Dictionary(Of String, String), f_Lire(l_Data))
    End Function

    Public Sub SetData(ByVal p_Section As String, ByVal p_Nom As String, ByVal p_Dic As Dictionary(Of String, String))
        Dim l_Section As XmlElement = f_Section(p_Section, True)
        For Each l_Ancien In f_Enfants(p_Section, "Data").Where(Function(e) e.GetAttribute("Name") = p_Nom)
            l_Section.RemoveChild(l_Ancien)
        Next
        Dim l_Data As XmlElement = f_Ecrire("Data", p_Dic)
        l_Data.SetAttribute("Name", p_Nom)
        l_Section.AppendChild(l_Data)
    End Sub

    ''' <summary>The list of dictionaries of the section (an ArrayList of Dictionary(Of String, String)).</summary>
    Public Function GetDataInSection(ByVal p_Section As String) As ArrayList
        Return New ArrayList(f_Enfants(p_Section, "Row").Select(Function(e) f_Lire(e)).ToList())
    End Function

    ''' <summary>Replaces the list of dictionaries of the section.</summary>
    Public Sub SetDataInSection(ByVal p_Section As String, ByVal p_Liste As IList)
        Dim l_Section As XmlElement = f_Section(p_Section, True)
        For Each l_Ancien In f_Enfants(p_Section, "Row")
            l_Section.RemoveChild(l_Ancien)
        Next
        If p_Liste Is Nothing Then Exit Sub
        For Each l_Dic As IDictionary(Of String, String) In p_Liste
            l_Section.AppendChild(f_Ecrire("Row", l_Dic))
        Next
    End Sub

#End Region

End Class
