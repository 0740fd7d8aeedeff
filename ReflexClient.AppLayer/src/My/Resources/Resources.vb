Namespace My.Resources

    ''' <summary>SQL scripts of the part kept as resources. Their texts are not in the tree.</summary>
    Friend Module Resources

        ''' <summary>
        ''' Moves the dates of a year of the document constraints ({0} old year, {1} new year). The script text is
        ''' absent from the tree: empty, so running it ends in the data layer's command error.
        ''' </summary>
        Friend ReadOnly Property sql_MEL_document As String
            Get
                Return String.Empty
            End Get
        End Property

    End Module

End Namespace
