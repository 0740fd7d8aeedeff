''' <summary>
''' Fournit un toolstrip menu item pouvant posséder deux en-têtes.
''' </summary>
Public Class VSToolStripAreaMenuItem
    Inherits ToolStripMenuItem

#Region " Membres et Constructeur "
    ''' <summary>
    ''' Holds two areas, index 0 and 1. OnPaint addresses both directly.
    ''' </summary>
    Private m_Area(1) As VSToolStripArea

    Private m_Index As Byte
    Private m_DefaultIndex As Byte

    ''' <summary>
    ''' Creates a new instance of the menu item.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        Dim i, lastIndex As Integer

        Me.m_Index = 0
        Me.m_DefaultIndex = 0

        lastIndex = Me.m_Area.GetUpperBound(0)

        For i = 0 To lastIndex
            'BEGIN
            Me.m_Area(i) = New VSToolStripArea(Me, i)
            'END
        Next i
    End Sub
#End Region

#Region " Properties "
    ''' <summary>
    ''' Specifies the areas of the item.
    ''' </summary>
    Public Property Area() As VSToolStripArea()
        Get
            Return Me.m_Area
        End Get
        Set(ByVal value As VSToolStripArea())
            Me.m_Area = value
        End Set
    End Property

    ''' <summary>
    ''' Specifies or retrieve the selected area of the item. False for the header or True for the footer if it exists.
    ''' </summary>
    Public Property AreaIndex() As Byte
        Get
            Return Me.m_Index
        End Get
        Set(ByVal value As Byte)
            ' Any non-zero value maps to 1, so the index always names one of the two areas.
            Me.m_Index = IIf(value = 0, 0, 1)
        End Set
    End Property

    ''' <summary>
    ''' Specifies or retrieve the default selected area of the item. False for the header or True for the footer if it exists.
    ''' </summary>
    Public Property DefaultIndex() As Byte
        Get
            Return Me.m_DefaultIndex
        End Get
        Set(ByVal value As Byte)
            ' Clamped the same way as AreaIndex.
            Me.m_DefaultIndex = IIf(value = 0, 0, 1)
        End Set
    End Property

    Friend ReadOnly Property MaxTextWidth() As Integer
        Get
            Return Me.m_MaxTextWidth
        End Get
    End Property

    Friend ReadOnly Property MaxTextHeight() As Integer
        Get
            Return Me.m_MaxTextHeight
        End Get
    End Property
#End Region

#Region " Private Properties "
    Dim m_MaxTextWidth, m_MaxTextHeight As Integer
#End Region

#Region " Méthodes "
    ''' <summary>
    ''' Draws the component.
    ''' </summary>
    ''' <param name="pe">Specifies the interaction between the area and the component.</param>
    Protected Overrides Sub OnPaint(ByVal pe As System.Windows.Forms.PaintEventArgs)
        Dim i As Integer
        Dim lastIndex As Integer

        Dim v_sf As SizeF

        MyBase.OnPaint(pe)

        ' Reset, then take the largest text size over all areas. Draw reads these values, so they
        ' must be set before it.
        Me.m_MaxTextWidth = 0
        Me.m_MaxTextHeight = 0

        lastIndex = Me.m_Area.GetUpperBound(0)

        For i = 0 To lastIndex
            'BEGIN
            v_sf = pe.Graphics.MeasureString(Me.m_Area(i).Text, Me.m_Area(i).Font)

            ' The Single width is rounded to Integer on assignment. For example, 57.6 becomes 58.
            Me.m_MaxTextWidth = Math.Max(Me.m_MaxTextWidth, v_sf.Width)
            Me.m_MaxTextHeight = Math.Max(Me.m_MaxTextHeight, v_sf.Height)
            'END
        Next i

        ' Area 1 is drawn first across the full item width. Area 0 then gets the width up to 5
        ' pixels left of area 1's bounds, so it sits to its left.
        Me.m_Area(1).Draw(pe.Graphics, Me.Size)
        Me.m_Area(0).Draw(pe.Graphics, New Size(Me.m_Area(1).Bounds.X - 5, Me.Height))
    End Sub

    ''' <summary>
    ''' Occurs when the user press the mouse button on the component.
    ''' </summary>
    ''' <param name="e">Specifies the mouse arguments.</param>
    Protected Overrides Sub OnMouseDown(ByVal e As System.Windows.Forms.MouseEventArgs)
        Dim v_r As Rectangle

        ' In the designer, clicks neither pick an area nor reach the base handler.
        If Not Me.DesignMode Then

            MyBase.OnMouseDown(e)

            ' An unchecked item falls back to the default area first. A click outside both areas
            ' therefore keeps the default.
            If Not Me.Checked Then
                Me.m_Index = Me.m_DefaultIndex
            End If

            Dim i, lastIndex As Integer

            lastIndex = Me.m_Area.GetUpperBound(0)

            For i = 0 To lastIndex
                'BEGIN
                v_r = Me.m_Area(i).Bounds

                ' Uses the bounds from the last paint. The first matching area wins.
                If v_r.Contains(e.X, e.Y) Then
                    Me.m_Index = i
                    Exit Sub
                End If
                'END
            Next i
        End If
    End Sub
#End Region
End Class
