Partial Public MustInherit Class claDataScript

    ''' <summary>
    ''' Reads every "Table" child of the element, fills the table name, keys, type, size, default
    ''' and field from its sub-elements, and runs one statement per named table through
    ''' RunJournalQuery. The locals are declared once, outside the loop, so a value set by one entry
    ''' stays in effect for a later entry that omits that sub-element. For example, a first entry
    ''' with Size 10 followed by one without Size gives a second statement that still gets 10.
    ''' </summary>
    Private Function ParseTableEntry(ByVal e As Xml.XmlElement) As Boolean
        Dim sNombre As String = String.Empty
        Dim sPK As String = String.Empty
        Dim sFK As String = String.Empty
        Dim sField As String = String.Empty
        Dim sTipoDato As String = String.Empty
        Dim sTamanno As String = String.Empty
        Dim sDefault As String = String.Empty
        Dim ediScript As String = String.Empty

        ' The loop casts each child node to XmlElement, so the element must hold only element
        ' children; a text or comment node directly inside it makes the For Each throw
        ' InvalidCastException.
        For Each xe As System.Xml.XmlElement In e.ChildNodes
            If xe.Name = "Table" Then
                ' Sub-elements are matched by exact name and unknown names are ignored, so their
                ' order inside an entry does not matter.
                For Each px As System.Xml.XmlElement In xe.ChildNodes
                    Select Case px.Name
                        Case "Table"
                            sNombre = px.InnerText
                        Case "PK"
                            sPK = px.InnerText
                        Case "FK"
                            sFK = px.InnerText
                        Case ""
                            ' Blank or whitespace-only text is not taken, so the value from a
                            ' previous entry is kept rather than cleared.
                            If px.InnerText.Trim() <> String.Empty Then
                                sField = px.InnerText
                            End If
                        Case "Tipo"
                            sTipoDato = px.InnerText
                        Case "Size"
                            If px.InnerText.Trim() <> String.Empty Then
                                sTamanno = px.InnerText
                            End If
                        Case "Default"
                            If px.InnerText.Trim() <> String.Empty Then
                                sDefault = px.InnerText
                            End If
                    End Select
                Next
                ' An entry with no table name, whether set here or carried over from an earlier
                ' entry, produces no statement and is skipped without error.
                If sNombre <> String.Empty Then
                    ediScript = FormatEntry(sNombre, sPK, sFK, sTipoDato, sTamanno, sDefault, sField)
                    ' Statements run one at a time in document order. The first one that fails
                    ' ends the method with False; earlier statements have already run and later
                    ' entries are left unprocessed.
                    If RunJournalQuery(ediScript) = False Then Return False
                End If
            End If
        Next

        Return True

    End Function

    ''' <summary>
    ''' Builds the statement for one table entry by filling a format template whose placeholders
    ''' take, by index, Table {0}, PK {1}, FK {2}, Tipo {3}, Size {4}, Default_ {5} and Field {6}.
    ''' </summary>
    Private Function FormatEntry(ByVal Table As String, ByVal PK As String, ByVal FK As String, ByVal Tipo As String, ByVal Size As String, ByVal Default_ As String, ByVal Field As String) As String
        '                                                                        TABLA-->0 
        '                                                                             PK-->1 
        '                                                                             FK-->2 
        '                                                                          TIPO-->3   (Char datatype)
        '                                                                        SIZE -->4
        '                                                                      DEFAULT-->5
        Dim iSize As Integer = Tipo.Trim.Length
        Dim sSQL As String

        ' The template is chosen by whether Tipo has non-blank text: iSize is the trimmed length
        ' of Tipo, not of Size, so a Tipo made only of spaces counts as absent.
        If iSize > 0 Then
            sSQL = ""
        Else
            sSQL = ""
        End If
        ' The same trailing part is appended whichever template was chosen.
        sSQL &= ""

        ' String.Format throws FormatException when the template refers to an index above 6 or
        ' contains an unmatched brace.
        Return String.Format(sSQL, Table, PK, FK, Tipo, Size, Default_, Field)

    End Function

    ''' <summary>
    ''' Walks "Field" children the same way as ParseTableEntry and turns each named entry into a
    ''' column change through FormatVariantEntry. Values carry over between entries in the same way,
    ''' because the locals live outside the loop.
    ''' </summary>
    Private Function ParseRecordVariant(ByVal e As Xml.XmlElement) As Boolean
        Dim sNombre As String = String.Empty
        Dim sCampo As String = String.Empty
        Dim sFK As String = String.Empty
        Dim sTipoDato As String = String.Empty
        Dim sTamanno As String = String.Empty
        Dim sDefault As String = String.Empty
        Dim sEdiScript As String = String.Empty

        For Each xe As System.Xml.XmlElement In e.ChildNodes
            If xe.Name = "Field" Then
                For Each ex As System.Xml.XmlElement In xe.ChildNodes
                    Select Case ex.Name
                        Case "Table"
                            sNombre = ex.InnerText
                        Case "Tipo"
                            sTipoDato = ex.InnerText
                        Case ""
                            sDefault = ex.InnerText
                        Case "Size"
                            sTamanno = ex.InnerText
                        Case ""
                            sFK = ex.InnerText
                        Case "Field"
                            If ex.InnerText.Trim() <> String.Empty Then
                                sCampo = ex.InnerText
                            End If
                    End Select
                Next
                If sNombre <> String.Empty Then
                    ' Arguments go by position, so sFK lands in the fifth parameter, named
                    ' sTamano, which becomes placeholder {4}; sCampo goes to Campo.
                    sEdiScript = FormatVariantEntry(sNombre, sTipoDato, sTamanno, sDefault, sFK, sCampo)
                    ' As in ParseTableEntry, the first failing statement ends the walk with False.
                    If RunJournalQuery(sEdiScript) = False Then Return False
                End If
            End If
        Next

        Return True

    End Function

    ''' <summary>
    ''' Formats in two passes: the inner String.Format puts Table into the bracketed name, and the
    ''' outer one fills {1} to {4} with Tipo, Size, DEfault and sTamano; Campo is passed as index 5
    ''' but never used. For example, Table "CLI", Tipo "VARCHAR", Size "(40)", DEfault "CLI" and
    ''' sTamano "NOM" give "ALTER TABLE [CLI] ALTER COLUMN VARCHAR(40);   UPDATE RF_FIELDS SET
    ''' LOG_SIZE = (40) WHERE TABLE_NAME = 'CLI' AND FIELD_NAME = 'NOM'". A brace in Table survives
    ''' the first pass and makes the outer String.Format throw FormatException.
    ''' </summary>
    Private Function FormatVariantEntry(ByVal Table As String, ByVal Tipo As String, ByVal Size As String, ByVal [DEfault] As String, ByVal sTamano As String, ByVal Campo As String) As String
        'SCRIPT PARA AGREGAR Un ENUMERADO EN UNA TABLA
        '                                                                        TABLA-->0 
        Return String.Format(String.Format("ALTER TABLE [{0}] ", Table) & "ALTER COLUMN {1}{2}; " & _
                             "  UPDATE RF_FIELDS SET LOG_SIZE = {2} WHERE TABLE_NAME = '{3}' AND FIELD_NAME = '{4}'", Table, Tipo, Size, [DEfault], sTamano, Campo)

    End Function

    ''' <summary>
    ''' Walks "Field" children the same way again and hands eight values to BuildStatement.
    ''' Carry-over between entries, skipping of unnamed entries and stopping at the first failure
    ''' all behave as in ParseTableEntry.
    ''' </summary>
    Private Function ParseExtendedEntry(ByVal e As Xml.XmlElement) As Boolean
        Dim sNombre As String = String.Empty
        Dim sPk As String = String.Empty
        Dim sField As String = String.Empty
        Dim sCampo As String = String.Empty
        Dim sDefault As String = String.Empty
        Dim sFk As String = String.Empty
        Dim sTipoDato As String = String.Empty
        Dim sTamanno As String = String.Empty
        Dim sEdiScript As String = String.Empty

        For Each xe As System.Xml.XmlElement In e.ChildNodes
            If xe.Name = "Field" Then
                For Each ex As System.Xml.XmlElement In xe.ChildNodes
                    Select Case ex.Name
                        Case "Table"
                            sNombre = ex.InnerText
                        Case "PK"
                            sPk = ex.InnerText
                        Case "FK"
                            sFk = ex.InnerText
                        Case "Size"
                            ' Size, Default and the field name ignore blank text, while the table
                            ' name and both keys take whatever text is present.
                            If ex.InnerText.Trim() <> String.Empty Then
                                sTamanno = ex.InnerText
                            End If
                        Case "Default"
                            If ex.InnerText.Trim() <> String.Empty Then
                                sDefault = ex.InnerText
                            End If
                        Case ""
                            If ex.InnerText.Trim() <> String.Empty Then
                                sField = ex.InnerText
                            End If
                        Case ""
                            sCampo = ex.InnerText
                        Case ""
                            sTipoDato = ex.InnerText
                    End Select
                Next
                If sNombre <> String.Empty Then
                    sEdiScript = BuildStatement(sNombre, sPk, sField, sCampo, sTamanno, sDefault, sFk, sTipoDato)
                    If RunJournalQuery(sEdiScript) = False Then Return False
                End If
            End If
        Next

        Return True

    End Function

End Class
