''' <summary>
''' Builds the WHERE clauses and DataView filters of the lists: AND/OR accumulation, check-box
''' filters, LIKE searches and literal preparation. A Module, so that files importing
''' CalreVo.Kernel call its members unqualified.
''' </summary>
Public Module SqlTools

    ''' <summary>
    ''' Adds a condition with AND. Both sides are parenthesised, so an OR on either side keeps
    ''' its meaning. An empty condition changes nothing.
    ''' </summary>
    Public Sub addAnd(ByRef p_Filtre As String, ByVal p_Condition As String)
        f_Ajouter(p_Filtre, p_Condition, " AND ")
    End Sub

    ''' <summary>
    ''' Adds a condition with OR, both sides parenthesised. An empty condition changes nothing.
    ''' </summary>
    Public Sub addOr(ByRef p_Filtre As String, ByVal p_Condition As String)
        f_Ajouter(p_Filtre, p_Condition, " OR ")
    End Sub

    Private Sub f_Ajouter(ByRef p_Filtre As String, ByVal p_Condition As String, ByVal p_Operateur As String)
        If String.IsNullOrWhiteSpace(p_Condition) Then Exit Sub
        If String.IsNullOrWhiteSpace(p_Filtre) Then
            p_Filtre = p_Condition.Trim()
        Else
            p_Filtre = "(" & p_Filtre.Trim() & ")" & p_Operateur & "(" & p_Condition.Trim() & ")"
        End If
    End Sub

    ''' <summary>Wraps a non-empty filter in parentheses.</summary>
    Public Sub addParentheses(ByRef p_Filtre As String)
        If Not String.IsNullOrWhiteSpace(p_Filtre) Then p_Filtre = "(" & p_Filtre.Trim() & ")"
    End Sub

    ''' <summary>
    ''' One check box of a list of values of one column: a ticked box adds "column = value" to
    ''' the OR part (the values kept), an unticked one adds "column &lt;&gt; value" to the AND
    ''' part (the values left out). The caller ANDs both parts into its filter.
    ''' </summary>
    Public Sub addCheckedFilter(ByRef p_FiltreEt As String, ByRef p_FiltreOu As String, ByVal p_Coche As Boolean,
                                ByVal p_Colonne As String, ByVal p_Valeur As Integer)
        If String.IsNullOrWhiteSpace(p_Colonne) Then Exit Sub
        If p_Coche Then
            addOr(p_FiltreOu, p_Colonne & " = " & p_Valeur.ToString())
        Else
            addAnd(p_FiltreEt, p_Colonne & " <> " & p_Valeur.ToString())
        End If
    End Sub

    ''' <summary>Adds, with OR, "column LIKE 'value%'" for each column. An empty value adds nothing.</summary>
    Public Sub addLikeStartFilter(ByRef p_Filtre As String, ByVal p_Valeur As String, ByVal ParamArray p_Colonnes() As String)
        f_Ajouter_Like(p_Filtre, p_Valeur, p_Colonnes, "")
    End Sub

    ''' <summary>Adds, with OR, "column LIKE '%value%'" for each column. An empty value adds nothing.</summary>
    Public Sub addLikeMidFilter(ByRef p_Filtre As String, ByVal p_Valeur As String, ByVal ParamArray p_Colonnes() As String)
        f_Ajouter_Like(p_Filtre, p_Valeur, p_Colonnes, "%")
    End Sub

    Private Sub f_Ajouter_Like(ByRef p_Filtre As String, ByVal p_Valeur As String, ByVal p_Colonnes() As String, ByVal p_Debut As String)
        If String.IsNullOrWhiteSpace(p_Valeur) OrElse p_Colonnes Is Nothing Then Exit Sub
        Dim l_Motif As String = PrepareString(p_Valeur.Trim(), False).Replace("[", "[[]").Replace("%", "[%]").Replace("*", "[*]")
        Dim l_Conditions As String = ""
        For Each l_Colonne As String In p_Colonnes
            If Not String.IsNullOrWhiteSpace(l_Colonne) Then
                addOr(l_Conditions, l_Colonne & " LIKE '" & p_Debut & l_Motif & "%'")
            End If
        Next
        addOr(p_Filtre, l_Conditions)
    End Sub

    ''' <summary>Returns "operands op operand", or the operand alone when there is none yet.</summary>
    Public Function addOperateur(ByVal p_Operateur As String, ByVal p_Operandes As String, ByVal p_Operande As String) As String
        If String.IsNullOrEmpty(p_Operandes) Then Return p_Operande
        If String.IsNullOrEmpty(p_Operande) Then Return p_Operandes
        Return p_Operandes & p_Operateur & p_Operande
    End Function

    ''' <summary>Doubles the quotes of a text; with p_Quotes, also wraps it in quotes.</summary>
    Public Function PrepareString(ByVal p_Texte As String, ByVal p_Quotes As Boolean) As String
        Dim l_Texte As String = If(p_Texte, "").Replace("'", "''")
        Return If(p_Quotes, "'" & l_Texte & "'", l_Texte)
    End Function

    ''' <summary>A date and time as invariant text, for a quoted literal of a DataTable filter.</summary>
    Public Function PrepareDateTime(ByVal p_Date As DateTime) As String
        Return p_Date.ToString("yyyy-MM-dd HH:mm:ss", Globalization.CultureInfo.InvariantCulture)
    End Function

    ''' <summary>Ids as "1,2,3" for an IN clause; "-1" for an empty list, so the clause stays valid.</summary>
    Public Function ConvertListIdToInClause(ByVal p_Ids As IEnumerable(Of Integer)) As String
        If p_Ids Is Nothing OrElse Not p_Ids.Any() Then Return "-1"
        Return String.Join(",", p_Ids)
    End Function

End Module
