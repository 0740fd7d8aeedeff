Option Strict On
Option Explicit On
Imports System.Drawing.Drawing2D
Imports System.ComponentModel
Imports System.ComponentModel.Design

Public Class VSColorSplitButtonEventArgs
    Inherits EventArgs

    Dim cl As Color
    Dim cn As Boolean
    Dim co As Boolean

    Public Sub New(ByVal p_Color As Color, ByVal p_isDefault As Boolean)

        cl = p_Color
        cn = p_isDefault
        ' Every new instance starts uncancelled; a handler sets Cancel to reject the chosen
        ' color.
        co = False

    End Sub

    Public Property Color() As Object
        Get
            Return cl
        End Get
        Set(ByVal value As Object)
            ' Throws InvalidCastException unless value is a Color; Nothing becomes an empty
            ' Color.
            cl = CType(value, Color)
        End Set
    End Property

    Public ReadOnly Property IsDefault() As Object
        Get
            Return cn
        End Get
    End Property


    Public Property Cancel() As Object
        Get
            Return co
        End Get
        Set(ByVal value As Object)
            ' Accepts any value convertible to Boolean, such as "True" or 1; Nothing gives
            ' False.
            co = CType(value, Boolean)
        End Set
    End Property

End Class
