' Carries a chosen color and whether it is the default through an event, plus a Cancel flag that
' starts False and can be set by handlers.
Option Strict On
Option Explicit On
Imports System.Drawing.Drawing2D
Imports System.ComponentModel
Imports System.ComponentModel.Design

Public Class VSColorSplitButtonEventArgs
    Inherits EventArgs

    Dim _color As Color
    Dim _isDefault As Boolean
    Dim _cancel As Boolean

    Public Sub New(ByVal p_Color As Color, ByVal p_isDefault As Boolean)

        _color = p_Color
        _isDefault = p_isDefault
        _cancel = False

    End Sub

    ''' <summary>
    ''' Typed as Object, so the getter boxes the stored Color and the setter unboxes it, throwing
    ''' InvalidCastException for non-Color values.
    ''' </summary>
    Public Property Color() As Object
        Get
            Return _color
        End Get
        Set(ByVal value As Object)
            _color = CType(value, Color)
        End Set
    End Property

    Public ReadOnly Property IsDefault() As Object
        Get
            Return _isDefault
        End Get
    End Property


    Public Property Cancel() As Object
        Get
            Return _cancel
        End Get
        Set(ByVal value As Object)
            ' Uses VB conversion rules, so numbers or "True"/"False" strings also convert.
            _cancel = CType(value, Boolean)
        End Set
    End Property

End Class
