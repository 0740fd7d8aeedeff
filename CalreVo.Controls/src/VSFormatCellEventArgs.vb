' Carries one grid cell's identity and its drawing settings to a cell-formatting handler, which
' may change the settings before they are read back. The grid, table, column and row are
' read-only; font, brushes, image index, row state, visibility, centering, border and replacement
' text can all be changed. The constructor fills everything not passed in with defaults:
' ImageIndex -1, row state Normal, value visible, not centered, no border, no border pen and empty
' NewText.
Option Strict On
Option Explicit On
Imports System.Drawing

Public Class VSFormatCellEventArgs
    Inherits EventArgs
    Private m_Table As Integer
    Private m_ColumnIndex As Integer
    Private m_RowIndex As Integer
    Private m_Font As Font
    Private m_BackBrush As Brush
    Private m_ForeBrush As Brush
    Private m_ImageIndex As Integer
    Private m_RowState As eDataGridRowState
    Private m_ValueVisible As Boolean
    Private m_Grid As VSDataGrid
    Private m_Centered As Boolean
    Private m_ShowBorder As Boolean
    Private m_BorderPen As Pen
    Private m_NewText As String
    ''' <summary>
    ''' The font and brushes are stored as passed; this class creates and releases none of them.
    ''' </summary>
    Public Sub New(ByVal Grid As VSDataGrid, ByVal Table As Integer, ByVal Column As Integer, ByVal Row As Integer, ByVal Font1 As Font, ByVal BackBrush As Brush, ByVal ForeBrush As Brush)
        m_Grid = Grid
        m_Table = Table
        m_ColumnIndex = Column
        m_RowIndex = Row
        m_Font = Font1
        m_BackBrush = BackBrush
        m_ForeBrush = ForeBrush
        ' ImageIndex starts at -1, below any zero-based list index, and keeps that value unless a
        ' handler assigns one.
        m_ImageIndex = -1
        m_RowState = eDataGridRowState.Normal
        m_ValueVisible = True
        m_Centered = False
        m_ShowBorder = False
        ' BorderPen starts as Nothing, and ShowBorder does not set it, so a handler that turns the
        ' border on must also supply a pen.
        m_BorderPen = Nothing
        ' NewText starts as an empty string rather than Nothing, so readers can test its length
        ' without a null check.
        m_NewText = String.Empty
    End Sub
    Public ReadOnly Property Grid() As VSDataGrid
        Get
            Return m_Grid
        End Get
    End Property
    Public ReadOnly Property Table() As Integer
        Get
            Return m_Table
        End Get
    End Property
    Public ReadOnly Property Column() As Integer
        Get
            Return m_ColumnIndex
        End Get
    End Property
    Public ReadOnly Property Row() As Integer
        Get
            Return m_RowIndex
        End Get
    End Property
    Public Property RowState() As eDataGridRowState
        Get
            Return m_RowState
        End Get
        Set(ByVal Value As eDataGridRowState)
            m_RowState = Value
        End Set
    End Property
    Public Property TextFont() As Font
        Get
            Return m_Font
        End Get
        Set(ByVal Value As Font)
            m_Font = Value
        End Set
    End Property
    Public Property BackBrush() As Brush
        Get
            Return m_BackBrush
        End Get
        Set(ByVal Value As Brush)
            m_BackBrush = Value
        End Set
    End Property
    Public Property ForeBrush() As Brush
        Get
            Return m_ForeBrush
        End Get
        Set(ByVal Value As Brush)
            m_ForeBrush = Value
        End Set
    End Property
    Public Property ImageIndex() As Integer
        Get
            Return m_ImageIndex
        End Get
        Set(ByVal Value As Integer)
            m_ImageIndex = Value
        End Set
    End Property
    Public Property ValueVisible() As Boolean
        Get
            Return m_ValueVisible
        End Get
        Set(ByVal Value As Boolean)
            m_ValueVisible = Value
        End Set
    End Property
    Public Property Centered() As Boolean
        Get
            Return m_Centered
        End Get
        Set(ByVal Value As Boolean)
            m_Centered = Value
        End Set
    End Property
    ''' <summary>
    ''' Typed as Object but stored as Boolean: the setter runs CBool, so True, "True" or a nonzero
    ''' number become True, Nothing becomes False, and text that is neither a boolean nor a number
    ''' throws InvalidCastException. The getter returns a boxed Boolean.
    ''' </summary>
    Public Property ShowBorder() As Object
        Get
            Return m_ShowBorder
        End Get
        Set(ByVal Value As Object)
            m_ShowBorder = CBool(Value)
        End Set
    End Property
    Public Property BorderPen() As Pen
        Get
            Return m_BorderPen
        End Get
        Set(ByVal value As Pen)
            m_BorderPen = value
        End Set
    End Property
    Public Property NewText() As String
        Get
            Return m_NewText
        End Get
        Set(ByVal value As String)
            m_NewText = value
        End Set
    End Property
End Class
