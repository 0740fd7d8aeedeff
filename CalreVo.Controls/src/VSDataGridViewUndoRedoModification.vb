Imports System.Windows.Forms
Imports System.Drawing

''' <summary>
''' One cell's value before and after a change step, located by its column and row indexes in
''' the grid.
''' </summary>
Public Class VSDataGridViewUndoRedoModification

#Region " **/*** Declarations ****** Champs ******************************************************* "

    ''' <summary> Colonne de la cellule </summary>
    Private m_intColumn As Int32
    ''' <summary> Ligne de la cellule </summary>
    Private m_intRow As Int32
    ''' <summary> Valeur de la cellule avant modification </summary>
    Private m_oValueBefore As Object
    ''' <summary> Valeur de la cellule après modification </summary>
    Private m_oValueAfter As Object

#End Region

#Region " **/*** Constructeurs ************************************ Constructeurs ************ "

    ''' <summary> constructeur </summary>
    Public Sub New()
        MyBase.New()

        ' A value of -1 means this constructor sets no cell.
        Me.m_intColumn = -1
        Me.m_intRow = -1
        Me.m_oValueBefore = Nothing

    End Sub

    ''' <summary> constructeur </summary>
    Public Sub New(ByVal p_intColumn As Int32, ByVal p_intRow As Int32, ByVal p_oValue As Object)
        MyBase.New()

        Me.m_intColumn = p_intColumn
        Me.m_intRow = p_intRow
        ' ValueAfter is left Nothing here. The owning step's Valider sets it from the grid.
        Me.m_oValueBefore = p_oValue

    End Sub

#End Region

#Region " **/*** Propriétés **************************************** Propriétés ******* "

    ''' <summary> Colonne de la cellule </summary>
    Public Property Column() As Int32
        Get
            Return Me.m_intColumn
        End Get
        Set(ByVal value As Int32)
            Me.m_intColumn = value
        End Set
    End Property

    ''' <summary> Ligne de la cellule </summary>
    Public Property Row() As Int32
        Get
            Return Me.m_intRow
        End Get
        Set(ByVal value As Int32)
            Me.m_intRow = value
        End Set
    End Property

    ''' <summary> Valeur de la cellule avant modification </summary>
    Public Property ValueBefore() As Object
        Get
            Return Me.m_oValueBefore
        End Get
        Set(ByVal value As Object)
            Me.m_oValueBefore = value
        End Set
    End Property

    ''' <summary> Valeur de la cellule après modification </summary>
    Public Property ValueAfter() As Object
        Get
            Return Me.m_oValueAfter
        End Get
        Set(ByVal value As Object)
            Me.m_oValueAfter = value
        End Set
    End Property

#End Region

End Class
