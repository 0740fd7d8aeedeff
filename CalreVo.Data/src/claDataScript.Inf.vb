' Builds statements from child elements of a schema-information XML element and runs each one
' through RunJournalQuery. Each Parse method walks the element's children, gathers text from their
' grandchildren into local strings, passes those strings to its Build method, and sends the result
' to RunJournalQuery. A Parse method returns False at the first statement RunJournalQuery rejects,
' and True once every child has been visited. The Build methods only join text with String.Format
' and keep no shared state.
Imports System.Xml


Partial Public MustInherit Class claDataScript


    ''' <summary>
    ''' Joins the already-built field, key, constraint and index text into one statement around the
    ''' given name, namespace and comment.
    ''' </summary>
    Private Function BuildStatement(ByVal Name As String, ByVal Namespace_ As String, ByVal Comment As String, ByVal DeclaredFields As String, ByVal PKFields As String, ByVal FKFields As String, ByVal Constraints As String, ByVal Indexs As String) As String
        ' The inner Format fills in Name first, and its output becomes part of the outer format
        ' string. In the outer Format the argument indexes are 0 Name, 1 Namespace_, 2
        ' DeclaredFields, 3 Comment, 4 PKFields, 5 FKFields, 6 Constraints and 7 Indexs, which is
        ' not the parameter order.
        BuildStatement = String.Format(String.Format("", Name) & "" & "", New Object() {Name, Namespace_, DeclaredFields, Comment, PKFields, FKFields, Constraints, Indexs})
    End Function

    ''' <summary>
    ''' Runs one statement for each qualifying child. It returns False as soon as RunJournalQuery
    ''' fails, and statements already run are not undone here.
    ''' </summary>
    Private Function ParseDefinition(ByVal InformationXML As XmlElement) As Boolean
        Dim InformationXMLChildNode As XmlElement, InformationXMLGrandChildNode As XmlElement
        ' These are declared outside the loop and never reset. A child that lacks one of the
        ' grandchildren reuses the value left by the previous child.
        Dim sName As String = String.Empty
        Dim sAttribute As String = ""
        Dim sDescription As String = String.Empty
        Dim sValue As String = String.Empty
        Dim sStatement As String = String.Empty
        '
        For Each InformationXMLChildNode In InformationXML.ChildNodes
            If InformationXMLChildNode.Name = "" Then
                For Each InformationXMLGrandChildNode In InformationXMLChildNode.ChildNodes
                    Select Case InformationXMLGrandChildNode.Name
                        Case ""
                            ' The attribute is replaced only by non-blank text, so a
                            ' whitespace-only element keeps the earlier value. The other fields
                            ' are taken untrimmed.
                            If InformationXMLGrandChildNode.InnerText.Trim <> String.Empty Then sAttribute = InformationXMLGrandChildNode.InnerText
                        Case "" : sName = InformationXMLGrandChildNode.InnerText
                        Case "" : sValue = InformationXMLGrandChildNode.InnerText
                        Case "" : sDescription = InformationXMLGrandChildNode.InnerText
                    End Select
                Next InformationXMLGrandChildNode
                ' A statement is built only when both value and description are non-empty. Other
                ' children are skipped silently.
                If sValue <> String.Empty Then
                    If sDescription <> String.Empty Then
                        sStatement = BuildAddClause(sAttribute, sName, sValue, sDescription)
                        If Not RunJournalQuery(sStatement) Then Return False
                    End If
                End If
            End If
        Next InformationXMLChildNode
        '
        Return True
    End Function

    ''' <summary>
    ''' Name and Value fill the first part, and all four arguments fill the second, in the order
    ''' Attribute, Name, Value, Description.
    ''' </summary>
    Private Function BuildAddClause(ByVal Attribute As String, ByVal Name As String, ByVal Value As String, ByVal Description As String) As String
        Return String.Format("", Name, Value) & String.Format("", Attribute, Name, Value, Description) & ""
    End Function

    ''' <summary>
    ''' Follows the same loop as ParseDefinition, but a child only needs a non-empty name to produce
    ''' a statement.
    ''' </summary>
    Private Function ParseIndexes(ByVal InformationXML As XmlElement) As Boolean
        Dim InformationXMLChildNode As XmlElement, InformationXMLGrandChildNode As XmlElement
        Dim sName As String = String.Empty
        Dim sDeclaration As String = ""
        Dim sStatement As String = String.Empty
        '
        For Each InformationXMLChildNode In InformationXML.ChildNodes
            If InformationXMLChildNode.Name = "" Then
                For Each InformationXMLGrandChildNode In InformationXMLChildNode.ChildNodes
                    Select Case InformationXMLGrandChildNode.Name
                        Case ""
                            ' A blank declaration leaves the previous one in place, which starts
                            ' as an empty string.
                            If InformationXMLGrandChildNode.InnerText.Trim <> String.Empty Then sDeclaration = InformationXMLGrandChildNode.InnerText
                        Case "" : sName = InformationXMLGrandChildNode.InnerText
                    End Select
                Next InformationXMLGrandChildNode
                ' A whitespace-only name still passes this test, because the name is not trimmed.
                If sName <> String.Empty Then
                    ' BuildIndexClause returns Object, so CStr converts its result to the String
                    ' that RunJournalQuery receives.
                    sStatement = CStr(BuildIndexClause(sDeclaration, sName))
                    If Not RunJournalQuery(sStatement) Then Return False
                End If
            End If
        Next InformationXMLChildNode
        '
        Return True
    End Function

    Private Function BuildIndexClause(ByVal Declaration As String, ByVal Name As String) As Object
        Return String.Format("", Name) & String.Format("", Declaration, Name) & ""
    End Function

    ''' <summary>
    ''' Same pattern as ParseIndexes, but each statement is built by BuildKeyClause.
    ''' </summary>
    Private Function ParseKeys(ByVal InformationXML As XmlElement) As Boolean
        Dim InformationXMLChildNode As XmlElement, InformationXMLGrandChildNode As XmlElement
        Dim sName As String = String.Empty
        Dim sDeclaration As String = ""
        Dim sStatement As String = String.Empty
        '
        For Each InformationXMLChildNode In InformationXML.ChildNodes
            If InformationXMLChildNode.Name = "" Then
                For Each InformationXMLGrandChildNode In InformationXMLChildNode.ChildNodes
                    Select Case InformationXMLGrandChildNode.Name
                        Case ""
                            If InformationXMLGrandChildNode.InnerText.Trim <> String.Empty Then sDeclaration = InformationXMLGrandChildNode.InnerText
                        Case "" : sName = InformationXMLGrandChildNode.InnerText
                    End Select
                Next InformationXMLGrandChildNode
                ' Only the name decides whether this child yields a statement; the declaration may
                ' still be empty.
                If sName <> String.Empty Then
                    sStatement = CStr(BuildKeyClause(sDeclaration, sName))
                    If Not RunJournalQuery(sStatement) Then Return False
                End If
            End If
        Next InformationXMLChildNode
        '
        Return True
    End Function

    Private Function BuildKeyClause(ByVal Declaration As String, ByVal Name As String) As Object
        Return String.Format("", Name) & String.Format("", Declaration, Name) & ""
    End Function

    ''' <summary>
    ''' Same pattern again, but with BuildConstraintClause, which already returns String, so no
    ''' conversion is needed.
    ''' </summary>
    Private Function ParseConstraints(ByVal InformationXML As XmlElement) As Boolean
        Dim InformationXMLChildNode As XmlElement, InformationXMLGrandChildNode As XmlElement
        Dim sName As String = String.Empty
        Dim sDeclaration As String = ""
        Dim sStatement As String = String.Empty
        '
        For Each InformationXMLChildNode In InformationXML.ChildNodes
            If InformationXMLChildNode.Name = "" Then
                For Each InformationXMLGrandChildNode In InformationXMLChildNode.ChildNodes
                    Select Case InformationXMLGrandChildNode.Name
                        Case ""
                            If InformationXMLGrandChildNode.InnerText.Trim <> String.Empty Then sDeclaration = InformationXMLGrandChildNode.InnerText
                        Case "" : sName = InformationXMLGrandChildNode.InnerText
                    End Select
                Next InformationXMLGrandChildNode
                If sName <> String.Empty Then
                    ' If this statement fails, any later constraint children are not processed.
                    sStatement = BuildConstraintClause(sDeclaration, sName)
                    If Not RunJournalQuery(sStatement) Then Return False
                End If
            End If
        Next InformationXMLChildNode
        '
        Return True
    End Function

    Private Function BuildConstraintClause(ByVal Declaration As String, ByVal Name As String) As String
        Return String.Format("", Name) & String.Format("", Declaration, Name) & ""
    End Function

    ''' <summary>
    ''' Name and Condition fill the first part, and Declaration, Name and Condition fill the second,
    ''' in that order.
    ''' </summary>
    Private Function BuildCheckClause(ByVal Declaration As String, ByVal Name As String, ByVal Condition As String) As String
        Return String.Format("", Name, Condition) & String.Format("", Declaration, Name, Condition) & ""
    End Function


End Class
