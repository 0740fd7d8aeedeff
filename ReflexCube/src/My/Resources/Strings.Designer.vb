Option Strict On
Option Explicit On

Namespace My.Resources

    '''<summary>
    '''  Texts of the cube (messages, default font, default date column), read from Strings.resx.
    '''</summary>
    Friend Class Strings

        Private Shared resourceMan As Global.System.Resources.ResourceManager

        Friend Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("ReflexCube.Strings", GetType(Strings).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend Shared Property Culture() As Global.System.Globalization.CultureInfo

        Friend Shared ReadOnly Property General_Columns_01() As String
            Get
                Return ResourceManager.GetString("General_Columns_01", Culture)
            End Get
        End Property

        Friend Shared ReadOnly Property General_Rows_01() As String
            Get
                Return ResourceManager.GetString("General_Rows_01", Culture)
            End Get
        End Property

        Friend Shared ReadOnly Property General_AxisLevel_01() As String
            Get
                Return ResourceManager.GetString("General_AxisLevel_01", Culture)
            End Get
        End Property

        Friend Shared ReadOnly Property General_AxisLevel_02() As String
            Get
                Return ResourceManager.GetString("General_AxisLevel_02", Culture)
            End Get
        End Property

        Friend Shared ReadOnly Property General_DefaultFont() As String
            Get
                Return ResourceManager.GetString("General_DefaultFont", Culture)
            End Get
        End Property

        Friend Shared ReadOnly Property General_Value_05() As String
            Get
                Return ResourceManager.GetString("General_Value_05", Culture)
            End Get
        End Property

    End Class

End Namespace
