''' <summary>Colours that the custom controls share with the tool strips of the theme.</summary>
Friend NotInheritable Class VSThemedColors
    Friend Shared ReadOnly Property ToolBorder As Color
        Get
            Return ProfessionalColors.ToolStripBorder
        End Get
    End Property
End Class
