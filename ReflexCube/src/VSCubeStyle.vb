Option Strict On
Option Explicit On

Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms
Imports ReflexClient.Common

''' --------------------------------------------------------------------------------
''' <summary>
''' Defined default display properties for cube header, cells, matrix...etc
''' </summary>
<Serializable()> _
Public Class VSCubeStyle
    Implements ICloneable

#Region " Field Members "
    ''' <summary>
    ''' Nothing means no font has been assigned. IsFontSet stays False until the Font setter runs.
    ''' </summary>
    Private mvarFont As Font = Nothing
    Private mvarColorization As Integer = 1
    Private mvarBackColor As Color = Color.White
    Private mvarForeColor As Color = Color.Black
    Private mvarBackColorBarDark As Color = Color.YellowGreen
    Private mvarBackColorBarLight As Color = Color.FromArgb(255, 182, 239, 59)
    ''' <summary>
    ''' Only the BackColor and ForeColor setters set this to True, and it is what IsColorSet
    ''' returns. Setting the bar colours leaves it unchanged.
    ''' </summary>
    Private mvarFromSerialization As Boolean = False
    Private mvarDefaultFont As Boolean = False
    ''' <summary>
    ''' Each style gets its own format instance, so styles created with New do not share one.
    ''' </summary>
    Private mvarFormat As VSCubeFormat = New VSCubeFormat(eCubeStyleMesure.Number)
#End Region

    Public Sub New()
        MyBase.New()
    End Sub

#Region " Public Properties "
    ''' <summary>
    ''' Background color
    ''' </summary>
    Public Property BackColor() As System.Drawing.Color
        Get
            Return mvarBackColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            mvarBackColor = Value
            mvarFromSerialization = True
        End Set
    End Property

    ''' <summary>
    ''' Font color
    ''' </summary>
    Public Property ForeColor() As System.Drawing.Color
        Get
            Return mvarForeColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            mvarForeColor = Value
            mvarFromSerialization = True
        End Set
    End Property

    ''' <summary>
    ''' Dark color of background
    ''' </summary>
    Public Property BarDarkColor() As System.Drawing.Color
        Get
            Return mvarBackColorBarDark
        End Get
        Set(ByVal Value As System.Drawing.Color)
            mvarBackColorBarDark = Value
        End Set
    End Property

    ''' <summary>
    ''' Light color of background
    ''' </summary>
    Public Property BarLightColor() As System.Drawing.Color
        Get
            Return mvarBackColorBarLight
        End Get
        Set(ByVal Value As System.Drawing.Color)
            mvarBackColorBarLight = Value
        End Set
    End Property

    Public Property Colorization() As Integer
        Get
            Return mvarColorization
        End Get
        Set(ByVal Value As Integer)
            mvarColorization = Value
        End Set
    End Property

    Public Property Font() As System.Drawing.Font
        Get
            Return mvarFont
        End Get
        Set(ByVal Value As System.Drawing.Font)
            mvarFont = Value
            ' The flag becomes True even when Nothing is assigned, and only Copy can set it back
            ' to False.
            mvarDefaultFont = True
        End Set
    End Property

    ''' <summary>
    ''' Specify if a color property has been changed
    ''' </summary>
    Friend ReadOnly Property IsColorSet() As Boolean
        Get
            Return mvarFromSerialization
        End Get
    End Property

    ''' <summary>
    ''' Specify if the font property has been changed
    ''' </summary>
    Friend ReadOnly Property IsFontSet() As Boolean
        Get
            Return mvarDefaultFont
        End Get
    End Property

    Public Property Format() As VSCubeFormat
        Get
            Return mvarFormat
        End Get
        Set(ByVal Value As VSCubeFormat)
            mvarFormat = Value
        End Set
    End Property
#End Region

#Region " Public Members "
    ''' <summary>
    ''' Cube style is copied from another one, the source.
    ''' </summary>
    ''' <param name="p_Source">Style to copy from to the current one</param>
    ''' <remarks>
    ''' Each propertie is affected from the source style. As a nice result, the style will have the same lokk &amp; feel 
    ''' that the source.
    ''' </remarks>
    Public Overridable Overloads Sub Copy(ByVal p_Source As VSCubeStyle)
        ' The Font object is shared rather than duplicated, so the copy and the source hold the
        ' same instance.
        Me.mvarFont = p_Source.Font
        ' The fields are assigned directly rather than through the setters. The setters would
        ' force the flags True, whereas this way the copy reports a change only if the source did.
        Me.mvarFromSerialization = p_Source.IsColorSet
        Me.mvarBackColorBarDark = p_Source.BarDarkColor
        Me.mvarDefaultFont = p_Source.IsFontSet
        Me.mvarBackColor = p_Source.BackColor
        Me.mvarForeColor = p_Source.ForeColor
        Me.mvarBackColorBarLight = p_Source.BarLightColor
        ' Format must not be Nothing here because Clone is called on it. The copy gets its own
        ' format, unlike the font.
        Me.mvarFormat = CType(p_Source.Format.Clone(), VSCubeFormat)
        Me.mvarColorization = p_Source.Colorization
    End Sub

    ''' <summary>
    ''' Clone : Duplicate the style
    ''' </summary>
    Public Overridable Function Clone() As Object Implements ICloneable.Clone
        Dim loStyle As New VSCubeStyle
        loStyle.Copy(Me)
        Return loStyle
    End Function
#End Region

End Class
