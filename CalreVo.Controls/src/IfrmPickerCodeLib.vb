''' <summary>
''' The code/label choice window that a VsCodeLibellePicker opens (set through its Picker property).
''' </summary>
Public Interface IfrmPickerCodeLib
    Property FiltreGrille As String
    Property ds_ListeCodes As DataSet
    Property Nom_DataTable As String
    Property Nom_Colonne_Code As String
    Property Nom_Colonne_Libelle As String
    Property Code_Initial As String
    Property Options_Visible As Boolean
    Property Titre As String
    ''' <summary>
    ''' Location and ShowDialog have the same signatures as the Windows Forms Form members, so a
    ''' form can implement them with its own inherited members, and ShowDialog shows it modal to
    ''' owner.
    ''' </summary>
    Property Location As Point
    ''' <summary>
    ''' Both results are read-only string arrays, so the window hands back its choice as a set of
    ''' values rather than one.
    ''' </summary>
    ReadOnly Property Code_Choisi As String()
    ReadOnly Property Libelle_Choisi As String()
    Sub Ajoute_Option(ByVal p_intCode As Integer, ByVal p_strLabel As String, ByVal p_blnEtat As Boolean, ByVal p_strFiltre As String,
                      ByVal p_strRelationFiltreLier As String, ByVal p_strColonneLier As String, ByVal p_strFiltreLier As String)
    Sub Ajoute_Filtre_Code_Libelle(ByVal p_intNumero As Integer, ByVal p_strLibelle As String, ByVal p_strCaption As String,
                                   ByVal p_strPrefixe As String, ByVal p_strSuffixe As String, ByVal p_strDescription As String,
                                   ByVal p_strAide As String, ByVal p_strInfoBulle As String, ByVal p_strPied As String)
    Sub Formulaire_Configurer()
    Sub Codes_Filtrer_Liste()
    Function ShowDialog(ByVal owner As IWin32Window) As DialogResult
End Interface
