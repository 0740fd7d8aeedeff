' Holds the state of an opportunity detail form. Read-only properties expose the current detail
' row's id and subject, with fallbacks when no row is loaded, and a forced-close flag is kept in a
' private field. Public fields hold company, establishment and contact ids, which stay zero until
' set, and private fields keep load flags, display options and helper objects.
Imports ReflexClient.Cfg
Imports ReflexClient.ToolBox

Imports CalreVo.DataBaseAccess.Query
Imports CalreVo.Kernel
Imports CalreVo.Controls
Imports ReflexClient.BO

Imports ClosedXML
Imports System.Windows.Forms.VisualStyles
Imports CalreVo.DataBaseAccess
Imports ReflexClient.BLL
Imports System.ComponentModel
Imports ReflexClient.Test_Control


Partial Public Class frmDetailOpport
    Inherits System.Windows.Forms.Form

    Public Property Fermeture_Forcee As Boolean
        Get
            Return _Formulaire_Fermeture_Forcee
        End Get
        Set(ByVal value As Boolean)
            _Formulaire_Fermeture_Forcee = value
        End Set
    End Property
    Public ReadOnly Property Id_Opport_Courant As Integer
        Get
            ' With no row loaded the property returns -1 instead of reading a field from a null
            ' row.
            If row_DetailOpport Is Nothing Then Return -1
            Return row_DetailOpport.id_opport
        End Get
    End Property

    Public ReadOnly Property Objet_Courant As String
        Get
            ' Without a row the subject is an empty string rather than Nothing.
            If row_DetailOpport Is Nothing Then Return String.Empty
            Return row_DetailOpport.objet
        End Get
    End Property


    Public _Id_Societe_Forcee As Integer = 0
    Public _Id_Etablis_Force As Integer = 0
    Public _Id_Contact_Force As Integer = 0

    Private _EcranCourant As Integer = -1

    Private _FormulaireCharge As Boolean = False
    Private _FormulaireSocieteForcee As Boolean = False
    Private _FormulaireContactForce As Boolean = False
    Private _Formulaire_Fermeture_Forcee As Boolean = False
    Private _Formulaire_Titre_Court As String = ""

    Private ima_Boutons As New System.Windows.Forms.ImageList

    Private _oVSCtlManager As New CalreVo.Controls.VSCtlManager
    Private _oSoundex As New CalreVo.Kernel.claSoundex

    Private _Cod_Pays_Defaut As String = ""

    Private _AfficherBarreOutlook As Boolean = True
    Private _AfficherBarreOutils As Boolean = True
    Private _AfficherBarreStatut As Boolean = True

    Private _ToolTip As New ToolTip

    ''' <summary>
    ''' The form is stored in s_DefInstance only after InitializeComponent has built its controls.
    ''' </summary>
    Public Sub New()
        ' Cet appel est requis par le concepteur.
        InitializeComponent()

        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().

        s_DefInstance = Me
    End Sub

End Class
