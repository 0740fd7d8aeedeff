Imports ReflexClient.Common.Utilities
Imports System.Drawing.Color
Imports ClosedXML.Excel
Imports CalreVo
Imports CalreVo.DocFileWriter

Partial Public Class frmCubeMaj

    ' ASSOCIATION D'ATTRIBUT
    Private _oBag As Common.claBag                                                                  ' Sac Log

    ' VARIABLES DE FORMULAIRE
    Private _Jeton_GelFormulaire As eJetonGelFormulaire                                             ' Chaque formulaire gelé doit connaitre le jeton qui l'a déclarer gelé

    ' VARIABLES D'APPLICATION
    Private _App_cube As AppLayer.claAppCubeAbstract
    Private _App_env As AppLayer.claAppEnv                                                          ' Instance de l'application environnement pour le cube en cours
    Private _oBaseERP As AppLayer.claAppBaseCube                                                    ' Instance de l'application provenant d'un type client (par ex huissiers)
    Private _Win_Synchro As claWinCubeSynchro                                                       ' IHM de synchronisation des données
    Private _ds_Export_Config As DataSet
    Private dt_ImportExport_TypeCube As DataTable
    Private _dicTypeFichier As AppLayer.dicTypeExportFichier

    ' LISTES
    Private _Liste_Cubes_Coches As Generic.List(Of eTypeCube)                                       ' Liste à jour des cubes cochés par l'utilisateur pour synchronisation
    ''' <summary>
    ''' These lists start as Nothing until they are constructed, so they must be created before any
    ''' cube is added.
    ''' </summary>
    Private _Liste_Cubes_Synchro As Generic.List(Of eTypeCube)                                      ' Liste de cubes passés à la synchronisation  
    Private _Liste_Cubes_Conso As Generic.List(Of eTypeCube)                                        ' Liste de cubes passés à la consolidation
    Private _Liste_Cubes_Vider As Generic.List(Of eTypeCube)                                        ' Liste de cubes passés au vidage

    Private _BaseInfoDepart As Common.claDataBaseInfo                                               ' Sauvegarde de la base avant modification. Si elle est modifiée alors toutes les infos relatives au cube doivent être rechargées et rafraichies
    Private _DeviseDepart As String                                                                 ' Sauvegarde de la devise en cours du cube avant son éventuelle modification. Si elle est modifiée alors le recalcul des cubes est nécessaire  
    Private _ListeCubeModifiee As Boolean                                                           ' Flag permettant de savoir que la liste a été modifiée et donc oblige un rechargement du panel Cube

    ''' <summary>
    ''' Nothing until a Stopwatch is assigned, so it must be created before any elapsed time is
    ''' read.
    ''' </summary>
    Private _Chrono As Stopwatch
    Private _frmPopUp As frmPopUp

End Class
