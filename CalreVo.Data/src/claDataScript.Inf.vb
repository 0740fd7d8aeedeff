Imports System.Xml


Partial Public MustInherit Class claDataScript


    Private Function BuildStatement(ByVal Name As String, ByVal Namespace_ As String, ByVal Comment As String, ByVal DeclaredFields As String, ByVal PKFields As String, ByVal FKFields As String, ByVal Constraints As String, ByVal Indexs As String) As String
        BuildStatement = String.Format(String.Format("", Name) & "" & "", New Object() {Name, Namespace_, DeclaredFields, Comment, PKFields, FKFields, Constraints, Indexs})
    End Function

    Private Function ParseDefinition(ByVal InformationXML As XmlElement) As Boolean
        Dim InformationXMLChildNode As XmlElement, InformationXMLGrandChildNode As XmlElement
        Dim sN As String = String.Empty
        Dim sA As String = ""
        Dim sD As String = String.Empty
        Dim sV As String = String.Empty
        Dim sT As String = String.Empty
        '
        For Each InformationXMLChildNode In InformationXML.ChildNodes
            If InformationXMLChildNode.Name = "" Then
                For Each InformationXMLGrandChildNode In InformationXMLChildNode.ChildNodes
                    Select Case InformationXMLGrandChildNode.Name
                        Case ""
                            If InformationXMLGrandChildNode.InnerText.Trim <> String.Empty Then sA = InformationXMLGrandChildNode.InnerText
                        Case "" : sN = InformationXMLGrandChildNode.InnerText
                        Case "" : sV = InformationXMLGrandChildNode.InnerText
                        Case "" : sD = InformationXMLGrandChildNode.InnerText
                    End Select
                Next InformationXMLGrandChildNode
                If sV <> String.Empty Then
                    If sD <> String.Empty Then
                        sT = BuildAddClause(sA, sN, sV, sD)
                        If Not RunJournalQuery(sT) Then Return False
                    End If
                End If
            End If
        Next InformationXMLChildNode
        '
        Return True
    End Function

    Private Function BuildAddClause(ByVal Attribute As String, ByVal Name As String, ByVal Value As String, ByVal Description As String) As String
        Return String.Format("", Name, Value) & String.Format("", Attribute, Name, Value, Description) & ""
    End Function

    Private Function ParseIndexes(ByVal InformationXML As XmlElement) As Boolean
        Dim InformationXMLChildNode As XmlElement, InformationXMLGrandChildNode As XmlElement
        Dim sN As String = String.Empty
        Dim sV As String = ""
        Dim sT As String = String.Empty
        '
        For Each InformationXMLChildNode In InformationXML.ChildNodes
            If InformationXMLChildNode.Name = "" Then
                For Each InformationXMLGrandChildNode In InformationXMLChildNode.ChildNodes
                    Select Case InformationXMLGrandChildNode.Name
                        Case ""
                            If InformationXMLGrandChildNode.InnerText.Trim <> String.Empty Then sV = InformationXMLGrandChildNode.InnerText
                        Case "" : sN = InformationXMLGrandChildNode.InnerText
                    End Select
                Next InformationXMLGrandChildNode
                If sN <> String.Empty Then
                    sT = CStr(BuildIndexClause(sV, sN))
                    If Not RunJournalQuery(sT) Then Return False
                End If
            End If
        Next InformationXMLChildNode
        '
        Return True
    End Function

    Private Function BuildIndexClause(ByVal Declaration As String, ByVal Name As String) As Object
        Return String.Format("", Name) & String.Format("", Declaration, Name) & ""
    End Function

    Private Function ParseKeys(ByVal InformationXML As XmlElement) As Boolean
        Dim InformationXMLChildNode As XmlElement, InformationXMLGrandChildNode As XmlElement
        Dim sN As String = String.Empty
        Dim sV As String = ""
        Dim sT As String = String.Empty
        '
        For Each InformationXMLChildNode In InformationXML.ChildNodes
            If InformationXMLChildNode.Name = "" Then
                For Each InformationXMLGrandChildNode In InformationXMLChildNode.ChildNodes
                    Select Case InformationXMLGrandChildNode.Name
                        Case ""
                            If InformationXMLGrandChildNode.InnerText.Trim <> String.Empty Then sV = InformationXMLGrandChildNode.InnerText
                        Case "" : sN = InformationXMLGrandChildNode.InnerText
                    End Select
                Next InformationXMLGrandChildNode
                If sN <> String.Empty Then
                    sT = CStr(BuildKeyClause(sV, sN))
                    If Not RunJournalQuery(sT) Then Return False
                End If
            End If
        Next InformationXMLChildNode
        '
        Return True
    End Function

    Private Function BuildKeyClause(ByVal Declaration As String, ByVal Name As String) As Object
        Return String.Format("", Name) & String.Format("", Declaration, Name) & ""
    End Function

    Private Function ParseConstraints(ByVal InformationXML As XmlElement) As Boolean
        Dim InformationXMLChildNode As XmlElement, InformationXMLGrandChildNode As XmlElement
        Dim sN As String = String.Empty
        Dim sV As String = ""
        Dim sT As String = String.Empty
        '
        For Each InformationXMLChildNode In InformationXML.ChildNodes
            If InformationXMLChildNode.Name = "" Then
                For Each InformationXMLGrandChildNode In InformationXMLChildNode.ChildNodes
                    Select Case InformationXMLGrandChildNode.Name
                        Case ""
                            If InformationXMLGrandChildNode.InnerText.Trim <> String.Empty Then sV = InformationXMLGrandChildNode.InnerText
                        Case "" : sN = InformationXMLGrandChildNode.InnerText
                    End Select
                Next InformationXMLGrandChildNode
                If sN <> String.Empty Then
                    sT = BuildConstraintClause(sV, sN)
                    If Not RunJournalQuery(sT) Then Return False
                End If
            End If
        Next InformationXMLChildNode
        '
        Return True
    End Function

    Private Function BuildConstraintClause(ByVal Declaration As String, ByVal Name As String) As String
        Return String.Format("", Name) & String.Format("", Declaration, Name) & ""
    End Function

    Private Function BuildCheckClause(ByVal Declaration As String, ByVal Name As String, ByVal Condition As String) As String
        Return String.Format("", Name, Condition) & String.Format("", Declaration, Name, Condition) & ""
    End Function


End Class
