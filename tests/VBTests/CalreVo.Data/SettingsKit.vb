Imports System.Configuration

''' <summary>The settings of a part (its My.Settings), changed for a test as an installation changes
''' them in the program's .config: under the test runner Mono reads no program's .config for them.</summary>
Friend Module SettingsKit

    ''' <summary>Gives the settings of p_Partie's assembly the values p_Valeurs (name, value, name,
    ''' value...) while p_Action runs, then reloads them.</summary>
    Friend Sub AvecReglages(ByVal p_Partie As Type, ByVal p_Action As Action, ByVal ParamArray p_Valeurs() As String)
        Dim lReglages = CType(p_Partie.Assembly.GetTypes().Single(Function(t) t.Name = "MySettings").GetProperty("Default").GetValue(Nothing), ApplicationSettingsBase)
        For i = 0 To p_Valeurs.Length - 1 Step 2
            lReglages(p_Valeurs(i)) = p_Valeurs(i + 1)
        Next
        Try
            p_Action()
        Finally
            lReglages.Reload()
        End Try
    End Sub

End Module
