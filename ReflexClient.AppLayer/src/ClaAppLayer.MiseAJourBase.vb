Option Strict Off

Imports ReflexClient.Common
Imports System.Data.SqlClient
Imports ReflexClient.DataLayer
Imports CalreVo.Kernel
Imports CalreVo.World


Partial Public Class ClaAppLayer

#Region "Accès à la base client"

#End Region

#Region "Initialisation DataTables (Mode Serveur)"

    ''' <summary>
    ''' Set by InitDataTablesServer to StartupPath, the sub-folder, a separator and the model name,
    ''' and read again by InitDataTablesServer_User1, so that method only looks in the right folder
    ''' after InitDataTablesServer has run.
    ''' </summary>
    Private m_Repertoire_Modele_de_base As String                ' Répertoire du modèle de base
    ''' <summary>
    ''' Parent model folder. InitDataTablesServer empties it when the folder it computed does not
    ''' exist on disk, so InitDataTable_viaModeleBase skips that level instead of failing.
    ''' </summary>
    Private m_Repertoire_Modele_parent As String                ' Modèle parent
    ''' <summary>
    ''' Universal parent folder. It is filled only when a parent model name is given, and
    ''' InitDataTablesServer returns False if it is filled but missing on disk.
    ''' </summary>
    Private m_Repertoire_Modele_parent_universel As String                ' Répertoire du modèle parent universel

    ' Textes et noms de ce traitement (séparateurs, extensions, noms de tables et de dossiers modèles, messages) :
    ' STR_ChaineRes les lisait dans une ressource chiffrée qui n'est pas dans les sources. Textes cachés : rien
    ' n'est décodé, ils restent vides.
    Private STR_ANTISLASH As String = ""
    Private STR_SLASH As String = ""
    Private STR_tiret_du_8 As String = ""
    ''' <summary>
    ''' Template file names are built as folder, STR_ANTISLASH, table name, STR_tiret_du_8 and then
    ''' this extension.
    ''' </summary>
    Private STR_EXTENSION_XML As String = ""
    Private STR_BASE_MODELE_PARENT_UNIVERSELLE As String = ""
    ''' <summary>
    ''' Table name that InitDataTablesServer handles apart: it is loaded only when
    ''' p_flag_Init_avec_CRM is True, and only from the sub-folder root with no parent levels.
    ''' </summary>
    Private STR_SEG_DU_BUDGET As String = ""
    ''' <summary>
    ''' Table name that the main loop of InitDataTablesServer never loads.
    ''' </summary>
    Private STR_NOM_DATATABLE_PLAN_COMPTABLE_REFLEX As String = ""
    ''' <summary>
    ''' Table loaded on its own by InitDataTablesServer_User1, outside the main table lists.
    ''' </summary>
    Private STR_AD_User As String = ""
    ''' <summary>
    ''' Prefix that, followed by the base name, gives the Doc database name that
    ''' ShrinkBase_and_Reorganize_Or_rebuild_All_Indexes looks for.
    ''' </summary>
    Private STR_Client_ As String = ""
    Private STR_Client_User_1 As String = ""
    Private STR_User_1 As String = ""
    ''' <summary>
    ''' Registry key that receives an ISO timestamp, written only after every shrink and reindex
    ''' step has succeeded.
    ''' </summary>
    Private STR_KEY_DERNIERE_REORGANISATION_BASE As String = ""
    ''' <summary>
    ''' Start of the error message; the failing directory path is appended to it.
    ''' </summary>
    Private STR_Chemin_directory_invalide As String = ""
    Private STR_FICHIER_INTROUVABLE As String = ""
    Private STR_Fin_du_rangement_des_tables_systemes As String = ""
    ''' <summary>
    ''' Placed between the database name and the underlying error text in every failure message of
    ''' the shrink and reindex method.
    ''' </summary>
    Private STR_ShrinkError As String = ""
    Private STR_ET_SI_TELLE_VIRGULE As String = ""
    Private STR_Version_non_Concordante_Avec_Setup As String = ""

    ''' <summary>Chargement des textes cachés de ce traitement : leur ressource est absente, rien n'est décodé.</summary>
    Private Sub STR_ChaineRes()
    End Sub

#End Region

#Region "Mise à jour de la base de données"

    ''' <summary>
    ''' Steps run in this order: load the texts; refuse if the base is not initialised; compare both
    ''' versions with their minimums; load the update script; create the Doc database if it is
    ''' absent; run the update inside a transaction, rolling back on failure; wait two seconds; save
    ''' the new version keys; commit; then run the steps that sit outside the transaction. The
    ''' result is True only when that last stage succeeds, or when both versions already match their
    ''' minimums, in which case nothing is run.
    ''' </summary>
    Public Function MiseAJourDataBase() As Boolean
        ' A result of 1 from Comparer_Versions, for either this comparison or the cube one, ends
        ' the method with False. A result of 0 for both means there is nothing to update.
        Dim l_Comparaison_Version As SByte
        ' Cube schema comparison. It follows the same rules as the main version and is checked
        ' with it in the same two tests.
        Dim l_Comparaison_Version_Cube As SByte
        ' Derived from Nom_BaseClient. CreateDataBase_Doc is called only when the SQL connection
        ' reports that this database does not exist, so running the update again never recreates
        ' it.
        Dim l_NomBaseDoc As String

1:      STR_ChaineRes()

2:      If m_Base_Initialisee = False Then
3:          m_ErrorMsg = Loc.GetText(Asy.IdRes, STR_ET_SI_TELLE_VIRGULE, STR_Version_non_Concordante_Avec_Setup)
4:          Return False
5:      End If

10:     l_Comparaison_Version = StringTools.Comparer_Versions(m_Version_Base, claDataBaseScripts.VersionBaseMinimaleMAJ, 0)
11:     l_Comparaison_Version_Cube = StringTools.Comparer_Versions(m_Version_Base_Cube, claDataBaseScripts.VersionBaseCubeMinimaleMAJ, 0)

12:     If l_Comparaison_Version = 1 OrElse l_Comparaison_Version_Cube = 1 Then
13:         m_ErrorMsg = Loc.GetText(Asy.IdRes, "", "")
14:         Return False
15:     End If

20:     If l_Comparaison_Version = 0 AndAlso l_Comparaison_Version_Cube = 0 Then
21:         m_ErrorMsg = Loc.GetText(Asy.IdRes, "", "", m_Nom_BaseClient)
22:         Return True
23:     End If

30:     m_DataBase.Text_NonRenseigne = "" & Loc.GetText(Asy.IdRes, "", "") & ""

31:     If Not m_DataBase.Charger_Script_MiseAJourDataBase(Nom_BaseClient, m_Version_Base, m_Version_Base_Cube) Then
32:         Return False
33:     End If

40:     l_NomBaseDoc = "" & Nom_BaseClient
41:     If Not CType(m_DataBase.Connection, CalreVo.Data.claSQLConnection).ExisteDataBase(l_NomBaseDoc) Then
42:         If Not m_DataBase.CreateDataBase_Doc(Nom_BaseClient) Then
43:             m_ErrorMsg = m_DataBase.ErrorMsg
44:             Return False
45:         End If
46:     End If

50:     m_DataBase.BeginTransaction()
51:     If Not m_DataBase.MiseAJourDataBase(Nom_BaseClient) Then
52:         m_ErrorMsg = m_DataBase.ErrorMsg
53:         m_DataBase.Rollback()
54:         Return False
55:     End If

60:     System.Threading.Thread.Sleep(2000)
61:     Sauvegarder_Version_Base()

62:     If Not m_DataBase.Commit() Then
63:         Return False
64:     End If

70:     If m_DataBase.MiseAJourDataBase_HorsTransaction(Nom_BaseClient) Then
71:         Return True
72:     End If

        ' Reached when MiseAJourDataBase_HorsTransaction fails. By then the transactional update
        ' has been committed and the version keys saved, so False here does not mean the base is
        ' back at its earlier version.
        Return False

    End Function


#End Region

#Region "Création/Initialisation des DATATABLES (Base Client)"

    ''' ---------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' Création/Initialisation des DATATABLES (Base Client)
    ''' </summary>
    ''' ---------------------------------------------------------------------------------------------------
    Public Function InitDataTablesServer(p_SousRepertoire_DataInitServer As String,
                                         p_ModeleBase As String,
                                         p_ModeleBaseParent As String,
                                         p_flag_Init_avec_CRM As Boolean) As Boolean
        ' Supplies three lists. Tables is read by index from 1 to NbTables, TablesSysteme becomes
        ' readable after InitTablesSysteme, and TablesDoc after InitTablesDoc, so each Init call
        ' must come before its loop.
        Dim l_vTables As New claTables()

        Dim Str_Table As String
        ' Drives the progress bar as Int(n / NbTables * 90). For example, table 3 of 12 gives
        ' Int(22.5) = 22, so this phase fills at most 90 percent.
        Dim l_Num_Table As Int16
        Dim l_Num_ModeleBase As Int16

        ' Root of the data-init sub-folder, without the model name. It is used only for the budget
        ' segment table, with empty parent folders, so that table is searched in this one place.
        Dim Str_repertoire_Modele_de_base As String = ""

        ' Progress message prefix; each table name is appended to it as the loop advances.
        Dim Str_Message_Init_DataTable As String = Loc.GetText(Asy.IdRes, "", "") & ""

1:
        ' This Do runs once, because every path ends in Return. Missing folders are handled in
        ' three ways: a missing model base folder or universal parent folder returns False, while
        ' a missing parent folder is only cleared. Client tables come first (progress up to 90),
        ' then system tables (95), then Doc tables with the Doc database selected. When CRM
        ' initialisation is off, OrElse short-circuits, so the budget segment table is skipped
        ' without any load attempt.
        Do
            '2/ Vérifier que le dossier modèle de base existe
2:          m_Repertoire_Modele_de_base = System.Windows.Forms.Application.StartupPath & p_SousRepertoire_DataInitServer & STR_ANTISLASH & p_ModeleBase
3:          m_Repertoire_Modele_parent = ""
4:          m_Repertoire_Modele_parent_universel = ""
5:          Str_repertoire_Modele_de_base = System.Windows.Forms.Application.StartupPath & p_SousRepertoire_DataInitServer & ""

            '3/ Vérifier que le dossier modèle parent universel existe
16:         '/ Si pas de modèle parent
17:         If String.IsNullOrWhiteSpace(p_ModeleBaseParent) = True Then
18:             m_Repertoire_Modele_parent_universel = ""
19:             If p_ModeleBase.LastIndexOf("") > -1 Then
20:                 m_Repertoire_Modele_parent = System.Windows.Forms.Application.StartupPath & p_SousRepertoire_DataInitServer & STR_ANTISLASH & p_ModeleBase.Remove(p_ModeleBase.LastIndexOf(""))
21:             Else
22:                 m_Repertoire_Modele_parent = ""
23:             End If
24:         Else
30:             m_Repertoire_Modele_parent_universel = System.Windows.Forms.Application.StartupPath & STR_SLASH & STR_BASE_MODELE_PARENT_UNIVERSELLE & STR_ANTISLASH & p_ModeleBaseParent
31:             If p_ModeleBaseParent.LastIndexOf("") > -1 Then
32:                 m_Repertoire_Modele_parent = System.Windows.Forms.Application.StartupPath & p_SousRepertoire_DataInitServer & STR_ANTISLASH & p_ModeleBaseParent.Remove(p_ModeleBaseParent.LastIndexOf(""))
33:             Else
34:                 m_Repertoire_Modele_parent = ""
35:             End If
40:         End If

41:         If My.Computer.FileSystem.DirectoryExists(m_Repertoire_Modele_de_base) = False Then
42:             m_ErrorMsg = STR_Chemin_directory_invalide & m_Repertoire_Modele_de_base
43:             Return False
44:         End If

45:         If String.IsNullOrWhiteSpace(m_Repertoire_Modele_parent_universel) = False Then
46:             If My.Computer.FileSystem.DirectoryExists(m_Repertoire_Modele_parent_universel) = False Then
47:                 m_ErrorMsg = STR_Chemin_directory_invalide & m_Repertoire_Modele_parent_universel
48:                 Return False
49:             End If
50:         End If

51:         If String.IsNullOrWhiteSpace(m_Repertoire_Modele_parent) = False Then
52:             If My.Computer.FileSystem.DirectoryExists(m_Repertoire_Modele_parent) = False Then
53:                 m_Repertoire_Modele_parent = ""
54:             End If
60:         End If

68:         If My.Computer.FileSystem.DirectoryExists(Str_repertoire_Modele_de_base) = False Then
69:             m_ErrorMsg = STR_Chemin_directory_invalide & Str_repertoire_Modele_de_base
70:             Return False
72:         End If

            '4 On récupère les données spécifiques à la base client
74:         For l_Num_Table = 1 To l_vTables.NbTables
80:             Rafraichir_Progression(CInt(Int(l_Num_Table / l_vTables.NbTables * 90)), Str_Message_Init_DataTable & l_vTables.Tables(l_Num_Table))
84:             If l_vTables.Tables(l_Num_Table) = STR_SEG_DU_BUDGET Then
92:                 If (p_flag_Init_avec_CRM = False) OrElse InitDataTable_viaModeleBase(l_vTables.Tables(l_Num_Table), Str_repertoire_Modele_de_base, String.Empty, String.Empty) Then
99:                 Else
100:                    Return False
102:                End If
119:            ElseIf l_vTables.Tables(l_Num_Table) <> STR_NOM_DATATABLE_PLAN_COMPTABLE_REFLEX Then
129:                If InitDataTable_viaModeleBase(l_vTables.Tables(l_Num_Table), m_Repertoire_Modele_de_base, m_Repertoire_Modele_parent, m_Repertoire_Modele_parent_universel) Then
138:                Else
139:                    Return False
141:                End If
147:            End If
        Next l_Num_Table

153:        Rafraichir_Progression((95), Loc.GetText(Asy.IdRes, "", STR_Fin_du_rangement_des_tables_systemes))

154:        l_vTables.InitTablesSysteme()

155:        For l_Num_ModeleBase = 1 To l_vTables.NbTablesSysteme
156:            If InitDataTable_viaModeleBase(l_vTables.TablesSysteme(l_Num_ModeleBase), m_Repertoire_Modele_de_base, m_Repertoire_Modele_parent, m_Repertoire_Modele_parent_universel) Then
162:            Else
163:                Return False
165:            End If
170:        Next

172:        m_DataBase.UseBaseDoc()

            ' Création des tables de la base Doc 
174:        l_vTables.InitTablesDoc()

            ' Initialisation des tables de la base Doc
176:        For Each Str_Table In l_vTables.TablesDoc
177:            If InitDataTable_viaModeleBase(Str_Table, m_Repertoire_Modele_de_base, m_Repertoire_Modele_parent, m_Repertoire_Modele_parent_universel) Then
183:            Else
184:                m_DataBase.UseBaseCRM()
185:                Return False
186:            End If
192:        Next

        ' Remise en CRM
194:        m_DataBase.UseBaseCRM()

            ' Reached only after all three lists have loaded. UseBaseCRM has already switched
            ' back, and the Doc loop also calls it before returning False, so the connection is
            ' not left on the Doc base.
            Return True
        Loop
    End Function

    ''' ---------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' !!!! VERSION N°1 SYNCHRONE !!!!
    ''' </summary>
    ''' ---------------------------------------------------------------------------------------------------
    Public Function InitDataTablesServer_User1() As Boolean
        ' Localised label. Combined with the separator and the table name, it gives the progress
        ' text shown at 99 percent.
        Dim l_IDText As String = Loc.GetText(Asy.IdRes, STR_Client_User_1, STR_User_1)
        Dim Str_Message_Init_DataTable As String = l_IDText & STR_Slash

3:      Rafraichir_Progression((99), Str_Message_Init_DataTable & STR_AD_User)
4:      If Not InitDataTable_viaModeleBase(STR_AD_User, m_Repertoire_Modele_de_base, m_Repertoire_Modele_parent, m_Repertoire_Modele_parent_universel) Then
5:          Return False
6:      End If

        ' True only when the user table loaded from the folder chain held in the fields. Those
        ' fields stay Nothing until InitDataTablesServer has set them.
        Return True
    End Function

#End Region

#Region "Mise à jour des DATATABLES à partir d'un fichier annexe"

    ''' <summary>
    ''' Searches the model base folder first, then the universal parent folder, then the parent
    ''' folder. The first place where the file exists wins, and a folder that is empty or whitespace
    ''' is skipped. The file found is passed to m_DataBase.InitDataTable_viaXML, whose ErrorMsg is
    ''' copied into m_ErrorMsg on failure. For example, if the base folder lacks the file, no
    ''' universal folder is given and the parent has it, the parent path is used. The Do runs once.
    ''' </summary>
    Private Function InitDataTable_viaModeleBase(p_NomTable As String,
                                                 p_repertoire_Modele_de_base As String,
                                                 p_repertoire_Modele_parent As String,
                                                 p_repertoire_Modele_parent_universel As String) As Boolean
        ' Once True, the later levels are not tested, because each of them first checks that this
        ' is still False.
        Dim l_Fichier_Trouve As Boolean = False

        ' Keeps the last path built. When no level has the file, the error message therefore shows
        ' the deepest location tried, such as the parent folder path when a parent folder is set.
        Dim l_Chemin_Fichier_XML As String

3:      Do

            '3 Vérifier que le fichier existe dans le modèle de base.
19:         l_Chemin_Fichier_XML = p_repertoire_Modele_de_base & STR_ANTISLASH & p_NomTable & STR_tiret_du_8 & STR_EXTENSION_XML
20:         l_Fichier_Trouve = My.Computer.FileSystem.FileExists(l_Chemin_Fichier_XML)

30:         If l_Fichier_Trouve = False Then

                '3.1 Vérifier que le fichier existe dans le modèle parent universel

40:             If String.IsNullOrWhiteSpace(p_repertoire_Modele_parent_universel) = True Then
50:             Else
51:                 l_Chemin_Fichier_XML = p_repertoire_Modele_parent_universel & STR_ANTISLASH & p_NomTable & STR_tiret_du_8 & STR_EXTENSION_XML
58:                 l_Fichier_Trouve = My.Computer.FileSystem.FileExists(l_Chemin_Fichier_XML)
66:             End If
70:         End If

            '3.2 Vérifier que le fichier existe dans le modèle parent

75:         If l_Fichier_Trouve = False Then
80:             If String.IsNullOrWhiteSpace(p_repertoire_Modele_parent) = True Then
90:             Else
91:                 l_Chemin_Fichier_XML = p_repertoire_Modele_parent & STR_ANTISLASH & p_NomTable & STR_tiret_du_8 & STR_EXTENSION_XML
98:                 l_Fichier_Trouve = My.Computer.FileSystem.FileExists(l_Chemin_Fichier_XML)
102:            End If
105:        End If

110:        If Not l_Fichier_Trouve Then
111:            m_ErrorMsg = STR_FICHIER_INTROUVABLE & l_Chemin_Fichier_XML
112:            Return False
114:        End If

117:        If m_DataBase.InitDataTable_viaXML(p_NomTable, l_Chemin_Fichier_XML) = False Then
118:            m_ErrorMsg = m_DataBase.ErrorMsg
119:            Return False
120:        End If

127:        Return True
        Loop
    End Function

#End Region

#Region "Modifications sur les bases de données (Shrink, Reorganize_Or_rebuild)"

    ''' <summary>
    ''' Asks the SQL connection whether the database exists on the server. The CType requires
    ''' m_DataBase.Connection to be a claSQLConnection.
    ''' </summary>
    Public Function ExisteDataBase(p_NomBase As String) As Boolean
        Return CType(m_DataBase.Connection, CalreVo.Data.claSQLConnection).ExisteDataBase(p_NomBase)
    End Function

    ''' ---------------------------------------------------------------------------------------
    ''' <summary>
    ''' Shrink la base de données et reorganizes or rebuilds all of the indexes in the specified database
    ''' </summary>
    ''' ---------------------------------------------------------------------------------------
    Public Function ShrinkBase_and_Reorganize_Or_rebuild_All_Indexes(p_NomBase As String) As Boolean

        ' Doc database name, made of the prefix followed by p_NomBase. It is shrunk and reindexed
        ' only when it exists, and UseBase(p_NomBase) is called on each exit from that block to
        ' make the main base current again.
        Dim l_RepertoireBaseClient As String
        ' Outcome of shrinking the main base. If it is False, nothing further runs.
        Dim l_Ok As Boolean

1:      STR_ChaineRes()

        ' Order: shrink the main base, reindex it, shrink the Doc base, reindex it, and then write
        ' the timestamp key. Any exception, including one from the registry write, is caught and
        ' reported with the same prefix as the other failures.
        Try

2:          l_Ok = m_DataBase.ShrinkBase(p_NomBase)
3:          If l_Ok = False Then
10:             m_ErrorMsg = p_NomBase & STR_ShrinkError & m_DataBase.ErrorMsg
11:             Return False
20:         End If

31:         If m_DataBase.Reorganize_Or_rebuild_All_Indexes(p_NomBase) = False Then
41:             m_ErrorMsg = p_NomBase & STR_ShrinkError & m_DataBase.ErrorMsg
42:             Return False
50:         End If

            ' Traitement identique (shrink et réorganisation des index) sur la base Doc 
51:         l_RepertoireBaseClient = STR_Client_ & p_NomBase
53:         If ExisteDataBase(l_RepertoireBaseClient) = True Then
            '   Si la base Doc n'existe pas sur le serveur alors rien à faire.
55:             If m_DataBase.ShrinkBase(l_RepertoireBaseClient) = False Then
60:                 m_ErrorMsg = l_RepertoireBaseClient & STR_ShrinkError & m_DataBase.ErrorMsg
61:                 m_DataBase.UseBase(p_NomBase)
62:                 Return False
63:             End If
64:             If m_DataBase.Reorganize_Or_rebuild_All_Indexes(l_RepertoireBaseClient) = False Then
70:                 m_ErrorMsg = l_RepertoireBaseClient & STR_ShrinkError & m_DataBase.ErrorMsg
71:                 m_DataBase.UseBase(p_NomBase)
72:                 Return False
73:             End If
74:             m_DataBase.UseBase(p_NomBase)
75:         End If

110:        m_DataBase.Registre.WriteKey(STR_KEY_DERNIERE_REORGANISATION_BASE, DateTimeTools.DateTimeToISO(Now))

80:     Catch ex As Exception
81:         m_ErrorMsg = p_NomBase & STR_ShrinkError & ex.Message
82:         Return False
100:    End Try

        ' Reached only after the timestamp key has been written.
        Return True
    End Function

#End Region

End Class
