' Declares the state frmDetailEtablis keeps for its lifetime (image lists, helper objects, flags,
' opportunity amounts and action counters) and exposes some of it through properties. The
' constructor builds the designer controls, then records the new form as the shared default
' instance. DefInstance hands that instance out only while it is not disposed.
Imports ReflexClient.Views
Imports System.Net.Mail

Imports CalreVo.Controls
Imports CalreVo.Kernel
Imports ReflexCube
Imports ClosedXML.Excel
Imports CalreVo.Acl10
Imports System.ComponentModel

Partial Public Class frmDetailEtablis
    Inherits System.Windows.Forms.Form

#Region "Variables globales"
    Private ima_Led As New ImageList
    Private ima_priorite As New ImageList
    Private ima_SensAction As New ImageList
    Private ima_FamilleAction As New ImageList
    Private ima_EtatAction As New ImageList
    Private ima_Boutons As New ImageList
    Private _oSoundex As New claSoundex
    Private _oVSCtlManager As New VSCtlManager
    Private _EcranCourant As Integer = -1
    Private _FormulaireCharge As Boolean = False
    Private _Formulaire_Fermeture_Forcee As Boolean = False

    Private _Formulaire_Titre_Court As String = ""
    Private _ListeCommune_Departement As String = "00"
    Private _ListeCommune_Ville As String = ":"
    Private _ListeCommune_Escape As Boolean = False
    Private _AfficherBarreOutlook As Boolean = True
    Private _AfficherBarreOutils As Boolean = True
    Private _AfficherBarreStatut As Boolean = True
    Private _lstHabilitations As New List(Of ReflexClient.Common.claElement)
    ''' <summary>
    ''' Declared with upper bound 1, so this array and the two like it below each hold two elements,
    ''' at indices 0 and 1.
    ''' </summary>
    Private _LibelleVoirOpport(1) As String
    ''' <summary>
    ''' The four opportunity amounts are Decimal, so sums of money add up without binary rounding
    ''' drift; all start at zero.
    ''' </summary>
    Private _MtOpport_Total As Decimal = 0
    Private _MtOpport_Selection As Decimal = 0
    Private _MtOpport_Pondere_Total As Decimal = 0
    Private _MtOpport_Pondere_Selection As Decimal = 0
    Private _LibelleVoirAction(1) As String
    Private _Nb_Actions_Retard As Integer = 0
    Private _EtatCheckBoxesAction(1) As sEtatCheckBoxesAction
    Private _ToolTip As New ToolTip

#End Region


#Region "Fonctions / Property liées"
    ''' <summary>
    ''' Returns the form's own list object, so callers that add or remove elements change the form's
    ''' list directly.
    ''' </summary>
    Public ReadOnly Property Liste_Habilitations() As List(Of ReflexClient.Common.claElement)
        Get
            Return _lstHabilitations
        End Get
    End Property


    Public Property Type_Relation() As Integer
        Get
            Return _Formulaire_Type_Relation
        End Get
        Set(ByVal value As Integer)
            _Formulaire_Type_Relation = value
        End Set
    End Property

    Public Property Cherche_Type_Relation() As Boolean
        Get
            Return _blnChercheTypeRelation
        End Get

        Set(ByVal value As Boolean)
            _blnChercheTypeRelation = value
        End Set
    End Property

     Public Property Fermeture_Forcee() As Boolean
        Get
            Return _Formulaire_Fermeture_Forcee
        End Get

        Set(ByVal value As Boolean)
            _Formulaire_Fermeture_Forcee = value
        End Set
    End Property

#End Region

    ''' <summary>
    ''' InitializeComponent runs before the form publishes itself, so any caller reaching it through
    ''' DefInstance finds its controls already built.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
        s_DefInstance = Me
    End Sub

    Public Shared ReadOnly Property DefInstance() As frmDetailEtablis
        Get
            ' OrElse short-circuits, so IsDisposed is read only when a reference exists. A closed
            ' and disposed form yields Nothing rather than a stale object.
            If s_DefInstance Is Nothing OrElse s_DefInstance.IsDisposed Then
                Return Nothing
            Else
                Return s_DefInstance
            End If
        End Get
    End Property

End Class
