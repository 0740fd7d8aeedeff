Imports System.Drawing.Printing
Imports ReflexClient.Common

''' <summary>
''' Ce que frmCube attend d'un contrôle graphique du cube (CtlChartCube, CtlTreemapCube) : il le
''' crée, l'initialise, lui donne ses titres, l'imprime et écoute ses clics.
''' </summary>
Public Interface IChartCube

    Sub Dispose()
    Property Unite1() As claWinCubeChartUnit
    Property Unite2() As claWinCubeChartUnit
    Property Impression_Active() As Boolean
    ReadOnly Property Message_Erreur() As String
    Property Nom_Diagramme() As String
    Property Titre_General() As String
    Property Dessiner_Marqueurs() As Boolean
    ReadOnly Property Contient_Annotations() As Boolean

    Sub Initialiser(ByVal p_Graph As dicGraphCube.claGraphCube, ByVal p_Id_Style1 As eCubeStyleMesure, ByVal p_Id_Style2 As eCubeStyleMesure, ByVal p_SymboleDevise As String)
    Sub Imprimer(ByVal e As PrintPageEventArgs, ByVal p_rectangle As Rectangle)
    Sub Ajouter_Sous_Titre(ByVal p_Texte As String)
    Sub Cacher_Tooltip()

    Event LeftClick As MouseEventHandler
    Event Print As EventHandler

End Interface
