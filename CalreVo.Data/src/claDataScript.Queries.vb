' Builds query strings from XML elements and hands each one to RunJournalQuery, with every fixed
' piece of text coming from StringResources.DecodeString. ParseEntry and ParseParameters walk the
' children of the given element, act only on children with one particular name, and read the text
' of their named sub-elements. FormatEntry and FormatCall then turn those texts into query
' strings. The first query that fails stops the walk, and the method returns False. ParseLines
' appends three fixed strings to Lines, and FormatMessage fills a seven-slot template in a
' reordered sequence.
Partial Public MustInherit Class claDataScript

    ''' <summary>
    ''' Appends three strings to Lines in a fixed order; the third is a template filled with four
    ''' decoded values.
    ''' </summary>
    Private Sub ParseLines()
        Dim tQuery As String = StringResources.DecodeString("", 59167)

        Lines.Add(tQuery)

        tQuery = StringResources.DecodeString("", 61361)
        Lines.Add(tQuery)

        ' Create the query:
        tQuery = String.Format(StringResources.DecodeString("", 57601), _
                               StringResources.DecodeString("", 63243), _
                               StringResources.DecodeString("", 60633), _
                               StringResources.DecodeString("", 61739), _
                               StringResources.DecodeString("", 61287))
        Lines.Add(tQuery)
    End Sub

    Private Function ParseEntry(ByVal tElement As Xml.XmlElement) As Boolean
        Dim tBody As String = String.Empty
        Dim tName As String
        Dim tCondition As String
        Dim tHaving As String
        Dim tLogic As String
        Dim tQuery As String

        ' These are set once, before the loop, so a matching node that lacks one of the
        ' sub-elements keeps the value read from an earlier matching node; tBody carries over the
        ' same way.
        tName = String.Empty
        tCondition = String.Empty
        tHaving = String.Empty
        tLogic = String.Empty
        tQuery = String.Empty

        Dim tNode As Xml.XmlElement

        For Each tNode In tElement.ChildNodes

            If tNode.Name = StringResources.DecodeString("", 61027) Then
                Dim tSubnode As Xml.XmlElement

                For Each tSubnode In tNode.ChildNodes

                    ' Sub-elements with any other name are ignored, and if a name repeats, the
                    ' last one read wins.
                    Select Case tSubnode.Name

                        Case StringResources.DecodeString("", 63663)
                            tName = tSubnode.InnerText

                        Case StringResources.DecodeString("", 59036)
                            tBody = tSubnode.InnerText

                        Case StringResources.DecodeString("", 62726)
                            tCondition = tSubnode.InnerText

                        Case StringResources.DecodeString("", 58297)
                            tHaving = tSubnode.InnerText

                        Case StringResources.DecodeString("", 58671)
                            tLogic = tSubnode.InnerText

                    End Select

                Next

                ' A matching node with no body text, and no body carried over from an earlier
                ' node, is skipped without running a query.
                If tBody = String.Empty Then
                    Continue For
                End If

                ' Create the query:
                tQuery = FormatEntry(tName, tBody, tCondition, tHaving, tLogic)

                ' Returns at the first failure, so later nodes are never run; the method also
                ' returns True when no child matches.
                If RunJournalQuery(tQuery) = False Then
                    Return False
                End If

            End If

        Next

        Return True
    End Function

    Private Function FormatEntry(ByVal tName As String, _
                                 ByVal tBody As String, _
                                 ByVal tCondition As String, _
                                 ByVal tHaving As String, _
                                 ByVal tLogic As String) As String

        ' The name is passed last, so it fills the template's fifth slot even though it is the
        ' method's first parameter.
        Return String.Format(StringResources.DecodeString("", 58203), _
                             tBody, tCondition, tHaving, tLogic, tName)
    End Function

    Private Function ParseParameters(ByVal tElement As Xml.XmlElement) As Boolean
        Dim tBody As String = String.Empty
        Dim tCondition As String
        Dim tParams() As String
        Dim tQuery As String

        ' Starts from a decoded default and is replaced only by text that is non-blank after
        ' trimming; the text stored is the untrimmed original.
        tCondition = StringResources.DecodeString("", 57914)
        tQuery = String.Empty
        ' Starts as a one-slot array holding Nothing, so FormatCall sees a length of 1 when no
        ' parameter list was read.
        ReDim tParams(0)

        Dim tNode As Xml.XmlElement

        For Each tNode In tElement.ChildNodes

            If tNode.Name = StringResources.DecodeString("", 62944) Then
                Dim tSubnode As Xml.XmlElement

                For Each tSubnode In tNode.ChildNodes

                    Select Case tSubnode.Name

                        Case StringResources.DecodeString("", 57823)
                            tBody = tSubnode.InnerText

                        Case StringResources.DecodeString("", 59072)
                            If tSubnode.InnerText.Trim <> String.Empty Then
                                tCondition = tSubnode.InnerText
                            End If

                        Case StringResources.DecodeString("", 62985)
                            ' With zero child nodes this becomes ReDim tParams(-1), an empty
                            ' array; FormatCall then returns an empty string, and that empty
                            ' string is still passed to RunJournalQuery.
                            ReDim tParams(tSubnode.ChildNodes.Count - 1)

                            Dim tNum As Integer
                            Dim tCount As Integer

                            tCount = tSubnode.ChildNodes.Count - 1

                            For tNum = 0 To tCount
                                ' ChildNodes.Item counts every node type, so text or comment nodes
                                ' also become parameters.
                                tParams(tNum) = tSubnode.ChildNodes.Item(tNum).InnerText
                            Next

                    End Select

                Next

                If tBody = String.Empty Then
                    Continue For
                End If

                ' Create the query:
                tQuery = FormatCall(tBody, tCondition, tParams)

                If RunJournalQuery(tQuery) = False Then
                    Return False
                End If

            End If
        Next

        Return True
    End Function

    Private Function FormatCall(ByVal tBody As String, ByVal tCondition As String, ByVal tParams() As String) As String
        Dim tClause As String
        Dim tNum As Integer
        Dim tQuery As String
        Dim tValues As String = String.Empty

        ' An empty parameter array yields an empty query rather than a malformed call.
        If tParams.Length <= 0 Then
            Return String.Empty
        End If

        ' Create the query:
        tQuery = String.Format(StringResources.DecodeString("", 61893), tBody)

        ' Every value except the last is followed by a separator, and the last is followed by a
        ' closing string; for example, a, b and c give a, separator, b, separator, c, closing
        ' string.
        For tNum = 0 To tParams.Length - 2
            tValues = tValues & tParams(tNum) & StringResources.DecodeString("", 61376)
        Next

        tValues = tValues & tParams(tParams.Length - 1) & StringResources.DecodeString("", 62137)

        tClause = StringResources.DecodeString("", 60959)
        ' The clause template receives the body, the condition and the joined values, and its
        ' result is placed between the prefix and a trailing string.
        tQuery &= String.Format(tClause, tBody, tCondition, tValues)
        tQuery &= StringResources.DecodeString("", 58232)

        Return tQuery
    End Function

    Private Function FormatMessage(ByVal tText1 As String, _
                                   ByVal tText2 As String, _
                                   ByVal tText3 As String, _
                                   ByVal tText4 As String, _
                                   ByVal tText5 As String, _
                                   ByVal tText6 As String, _
                                   ByVal tText7 As String) As String

        ' tText7 fills the fifth slot, and tText5 and tText6 shift to the sixth and seventh slots.
        Return String.Format(StringResources.DecodeString("", 60489), _
                             tText1, tText2, tText3, tText4, tText7, tText5, tText6)
    End Function

End Class
