' Draws a separator line, horizontal or vertical, and shows a caption label to the left of
' horizontal lines. Each property setter invalidates the control, and ResizeRedraw repaints it on
' resize, so OnPaint rebuilds the whole drawing from the current size every time. The two 3D
' styles draw a white highlight shifted down or right, then a darker line over the centre. The
' flat style draws a single line in ForeColor.
Imports System.ComponentModel

Public Class VSLine
    Inherits UserControl

    Public Enum VSLine_STYLE As Byte
        ColorFlat = 0
        Color3D = 1
        Gray3D = 2
    End Enum

    ''' <summary>
    ''' One pen serves every paint, and OnPaint sets its width and colour before each line is drawn.
    ''' </summary>
    Private m_Pen As New Pen(Color.Black)

    Private m_Epaisseur As Integer
    Private m_Style As VSLine_STYLE
    Private m_Orientation As Orientation

    Public Sub New()
        MyBase.New()

        m_Epaisseur = 1
        m_Style = VSLine_STYLE.Gray3D
        m_Orientation = Orientation.Horizontal

        'Ce constructeur est requis pour le Concepteur Windows Form.
        InitializeComponent()

        ' A decorative line should not receive focus from the Tab key.
        Me.TabStop = False

        'Style du contrôle
        SetStyle(ControlStyles.ResizeRedraw, True)
    End Sub

    ''' <summary>
    ''' Pen width in pixels, which also chooses how far the 3D highlight is shifted.
    ''' </summary>
    <DefaultValue(1), Description("Epaisseur de la ligne"), Category("Ligne")> _
    Public Property Epaisseur() As Integer
        Get
            Return m_Epaisseur
        End Get
        Set(v As Integer)
            m_Epaisseur = v
            Me.Invalidate()
        End Set
    End Property

    <DefaultValue(GetType(VSLine_STYLE), "Gray3D"), Description("Style"), Category("Ligne")> _
    Public Property Style() As VSLine_STYLE
        Get
            Return m_Style
        End Get
        Set(v As VSLine_STYLE)
            m_Style = v
            Me.Invalidate()
        End Set
    End Property

    <DefaultValue(GetType(Orientation), "Horizontal"), Description("Orientation"), Category("Ligne")> _
    Public Property Orientation() As Orientation
        Get
            Return m_Orientation
        End Get
        Set(v As Orientation)
            m_Orientation = v
            Me.Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' The text is stored in the caption label, which OnPaint shows only for horizontal lines.
    ''' </summary>
    <Browsable(True), DesignerSerializationVisibility(DesignerSerializationVisibility.Visible), DefaultValue("")> _
    Public Overrides Property Text() As String
        Get
            Return CaptionLabel.Text
        End Get
        Set(v As String)
            CaptionLabel.Text = v
            Me.Invalidate()
        End Set
    End Property

    Protected Overrides Sub OnPaint(p_pe As System.Windows.Forms.PaintEventArgs)

        MyBase.OnPaint(p_pe)

        Dim nWidth, nHeight As Integer
        Dim nOffset As Int16
        ' When the control is docked, the right and bottom padding is trimmed from the end of the
        ' line.
        Select Case Me.Dock
            Case DockStyle.None
                nWidth = Me.Width
                nHeight = Me.Height
            Case Else
                nWidth = Me.Width - Padding.Right
                nHeight = Me.Height - Padding.Bottom
        End Select

        CaptionLabel.Visible = (m_Orientation = Orientation.Horizontal)
        ' Centres the caption vertically, for example a height of 20 and a label of 13 give a Top
        ' of 10 - 6 = 4.
        CaptionLabel.Top = ((Me.Height \ 2) - (CaptionLabel.Height \ 2))
        m_Pen.Width = m_Epaisseur

        If m_Style = VSLine_STYLE.Gray3D Or m_Style = VSLine_STYLE.Color3D Then

            m_Pen.Color = Color.White

            'Si l'épaisseur du trait est inférieure à 3 alors le deplacement est 1 sinon 2
            nOffset = IIf(m_Epaisseur < 3, 1, 2)

            ' For a width of 1 or 2 the shift is 1 pixel, and from a width of 3 it is 2, so the
            ' highlight still shows beside a thicker main line.
            If m_Orientation = Orientation.Horizontal Then
                ' The highlight starts 2 pixels past the caption and runs to the full length,
                ' while the main line below ends 2 pixels short, which gives the raised edge look;
                ' for a height of 20 the lines sit at y 11 and y 10.
                p_pe.Graphics.DrawLine(m_Pen, CaptionLabel.Width + 2, (Me.Height \ 2) + nOffset, nWidth, (Me.Height \ 2) + nOffset)
            Else
                p_pe.Graphics.DrawLine(m_Pen, (Me.Width \ 2) + nOffset, 2, (Me.Width \ 2) + nOffset, nHeight)
            End If

            ' Gray3D always uses dark grey, while Color3D takes ForeColor for the darker line.
            If m_Style = VSLine_STYLE.Gray3D Then
                m_Pen.Color = Color.DarkGray
            Else
                m_Pen.Color = Me.ForeColor
            End If

            If m_Orientation = Orientation.Horizontal Then
                p_pe.Graphics.DrawLine(m_Pen, CaptionLabel.Width, (Me.Height \ 2), nWidth - 2, (Me.Height \ 2))
            Else
                p_pe.Graphics.DrawLine(m_Pen, (Me.Width \ 2), 0, (Me.Width \ 2), nHeight - 2)
            End If
        Else
            ' The flat style draws one line from the caption, or from the top, to the full length.
            m_Pen.Color = Me.ForeColor

            If m_Orientation = Orientation.Horizontal Then
                p_pe.Graphics.DrawLine(m_Pen, CaptionLabel.Width, (Me.Height \ 2), nWidth, (Me.Height \ 2))
            Else
                p_pe.Graphics.DrawLine(m_Pen, (Me.Width \ 2), 0, (Me.Width \ 2), nHeight)
            End If
        End If
    End Sub

End Class
