Imports System.Net.NetworkInformation

''' <summary>Machine, screen and keyboard helpers.</summary>
Public NotInheritable Class SystemTools

    Private Sub New()
    End Sub

    ''' <summary>
    ''' The current call stack as text. p_AvecFichiers adds file names and line numbers;
    ''' p_SansAppelant leaves out the frame of this call.
    ''' </summary>
    Public Shared Function GetStacktrace(ByVal p_AvecFichiers As Boolean, ByVal p_SansAppelant As Boolean) As String
        Return New StackTrace(If(p_SansAppelant, 1, 0), p_AvecFichiers).ToString()
    End Function

    Public Shared Function IsNetworkAvailable() As Boolean
        Try
            Return NetworkInterface.GetIsNetworkAvailable()
        Catch
            Return False
        End Try
    End Function

    ''' <summary>True in a remote-desktop (terminal server) session, where several users share the machine.</summary>
    Public Shared Function MultiSession() As Boolean
        Return SystemInformation.TerminalServerSession
    End Function

    ''' <summary>The screen scale of the form: its DPI over the 96 DPI its layout was designed at.</summary>
    Public Shared Sub SetScaleFactor(ByVal p_Form As Form, ByRef p_XScale As Single, ByRef p_YScale As Single)
        Using l_Graphics As Graphics = p_Form.CreateGraphics()
            p_XScale = l_Graphics.DpiX / 96.0F
            p_YScale = l_Graphics.DpiY / 96.0F
        End Using
    End Sub

    ''' <summary>True for the keys of a digit (top row or keypad) or a letter.</summary>
    Public Shared Function Key_IsDigitOrLetter(ByVal p_KeyValue As Integer) As Boolean
        Dim l_Key As Keys = CType(p_KeyValue, Keys)
        Return (l_Key >= Keys.D0 AndAlso l_Key <= Keys.D9) OrElse (l_Key >= Keys.NumPad0 AndAlso l_Key <= Keys.NumPad9) _
            OrElse (l_Key >= Keys.A AndAlso l_Key <= Keys.Z)
    End Function

    ''' <summary>True when the point lies on one of the screens.</summary>
    Public Shared Function ScreensContains(ByVal p_Point As Point) As Boolean
        Return Screen.AllScreens.Any(Function(s) s.WorkingArea.Contains(p_Point))
    End Function

    ''' <summary>Moves, and shrinks if needed, the form into the working area of its screen.</summary>
    Public Shared Sub FitFormInScreen(ByVal p_Form As Form)
        Dim l_Zone As Rectangle = Screen.FromControl(p_Form).WorkingArea
        Dim l_Largeur As Integer = Math.Min(p_Form.Width, l_Zone.Width)
        Dim l_Hauteur As Integer = Math.Min(p_Form.Height, l_Zone.Height)
        Dim l_X As Integer = Math.Max(l_Zone.Left, Math.Min(p_Form.Left, l_Zone.Right - l_Largeur))
        Dim l_Y As Integer = Math.Max(l_Zone.Top, Math.Min(p_Form.Top, l_Zone.Bottom - l_Hauteur))
        p_Form.Bounds = New Rectangle(l_X, l_Y, l_Largeur, l_Hauteur)
    End Sub

End Class
