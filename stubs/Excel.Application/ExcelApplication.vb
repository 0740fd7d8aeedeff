' Stand-in for the Excel application that the grids and the cube reach with
' CreateObject("Excel.Application"): only the members CalreVo.Controls and ReflexClient.WinForm
' call. It keeps the workbooks in memory; SaveAs and SaveCopyAs write each sheet's cells to the
' file as tab-separated text, one sheet after another.
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Text.RegularExpressions

<ProgId("Excel.Application")>
Public Class Application
    Public Property Visible As Boolean
    Public Property ScreenUpdating As Boolean = True
    Public Property CutCopyMode As Integer
    Public Property WindowState As Integer
    ''' <summary>The version the stand-in answers as (the 16384-column sheets of Excel 2007 and later).</summary>
    Public ReadOnly Property Version As String = "16.0"
    Public ReadOnly Property Workbooks As New Workbooks()

    Public Sub Quit()
        Workbooks.Items.Clear()
    End Sub
End Class

Public Class Workbooks
    Friend ReadOnly Items As New List(Of Workbook)

    Public Function Add() As Workbook
        Dim book As New Workbook()
        Items.Add(book)
        Return book
    End Function
End Class

Public Class Workbook
    Private ReadOnly _sheets As New List(Of Worksheet) From {New Worksheet("Feuil1")}

    Public ReadOnly Property Sheets(ByVal index As Integer) As Worksheet
        Get
            Return _sheets(index - 1)
        End Get
    End Property

    Public ReadOnly Property Worksheets(ByVal index As Integer) As Worksheet
        Get
            Return _sheets(index - 1)
        End Get
    End Property

    Public ReadOnly Property ActiveSheet(Optional ByVal index As Integer = 1) As Worksheet
        Get
            Return _sheets(index - 1)
        End Get
    End Property

    Public Sub SaveAs(ByVal fileName As String)
        Using w As New StreamWriter(fileName)
            For Each sheet As Worksheet In _sheets
                sheet.WriteTo(w)
            Next
        End Using
    End Sub

    Public Sub SaveCopyAs(ByVal fileName As String)
        SaveAs(fileName)
    End Sub

    ''' <summary>
    ''' The body is empty and saveChanges is ignored: in Excel, Close(True) saves the workbook, here
    ''' nothing is written unless SaveAs or SaveCopyAs was called.
    ''' </summary>
    Public Sub Close(Optional ByVal saveChanges As Boolean = False)
    End Sub
End Class

Public Class Worksheet
    Friend ReadOnly Values As New SortedDictionary(Of Integer, SortedDictionary(Of Integer, Object))

    Friend Sub New(ByVal sheetName As String)
        Name = sheetName
    End Sub

    Public Property Name As String

    Public ReadOnly Property Cells(ByVal row As Integer, ByVal column As Integer) As Range
        Get
            Return New Range(Me, row, column, row, column)
        End Get
    End Property

    ''' <summary>A range given as "B2" or "A1:C3".</summary>
    Public ReadOnly Property Range(ByVal address As String) As Range
        Get
            Dim m As Match = Regex.Match(address.Trim().ToUpperInvariant(), "^([A-Z]+)(\d+)(?::([A-Z]+)(\d+))?$")
            ' Only A1-style cells and rectangles are accepted; Excel also takes forms such as
            ' "A:A", "1:1" or defined names, which all throw this error here.
            If Not m.Success Then Throw New COMException("Exception from HRESULT: 0x800A03EC", &H800A03EC)
            Dim c1 As Integer = ColumnNumber(m.Groups(1).Value), r1 As Integer = CInt(m.Groups(2).Value)
            If Not m.Groups(3).Success Then Return New Range(Me, r1, c1, r1, c1)
            Return New Range(Me, r1, c1, CInt(m.Groups(4).Value), ColumnNumber(m.Groups(3).Value))
        End Get
    End Property

    Private Shared Function ColumnNumber(ByVal letters As String) As Integer
        Dim n As Integer = 0
        For Each ch As Char In letters
            n = n * 26 + (AscW(ch) - AscW("A"c) + 1)
        Next
        Return n
    End Function

    Friend Function AnyValue(ByVal row1 As Integer, ByVal row2 As Integer, ByVal column1 As Integer, ByVal column2 As Integer) As Boolean
        For Each row As KeyValuePair(Of Integer, SortedDictionary(Of Integer, Object)) In Values
            If row.Key < row1 OrElse row.Key > row2 Then Continue For
            For Each cell As KeyValuePair(Of Integer, Object) In row.Value
                If cell.Key >= column1 AndAlso cell.Key <= column2 AndAlso Convert.ToString(cell.Value) <> "" Then Return True
            Next
        Next
        Return False
    End Function

    Friend Sub WriteTo(ByVal w As TextWriter)
        ' Each sheet begins with a "[name]" line, and values go through Convert.ToString with the
        ' invariant culture, whatever file format the name asks for; Excel writes a real workbook
        ' instead.
        w.WriteLine("[" & Name & "]")
        If Values.Count = 0 Then Return
        Dim lastColumn As Integer = Values.Values.Max(Function(r) r.Keys.Max())
        For row As Integer = 1 To Values.Keys.Max()
            Dim cells As New List(Of String)
            For column As Integer = 1 To lastColumn
                Dim value As Object = Nothing
                If Values.ContainsKey(row) AndAlso Values(row).TryGetValue(column, value) Then
                    cells.Add(Convert.ToString(value, Globalization.CultureInfo.InvariantCulture))
                Else
                    cells.Add("")
                End If
            Next
            w.WriteLine(String.Join(vbTab, cells))
        Next
    End Sub
End Class

''' <summary>Cells from (Row1, Column1) to (Row2, Column2); formats are kept but not written.</summary>
Public Class Range
    Private ReadOnly _sheet As Worksheet
    Private ReadOnly _row1, _column1, _row2, _column2 As Integer
    Private ReadOnly _borders As New Dictionary(Of Integer, Border)

    Friend Sub New(ByVal sheet As Worksheet, ByVal row1 As Integer, ByVal column1 As Integer, ByVal row2 As Integer, ByVal column2 As Integer)
        _sheet = sheet : _row1 = row1 : _column1 = column1 : _row2 = row2 : _column2 = column2
    End Sub

    ''' <summary>The value of the first cell; setting it fills every cell of the range.</summary>
    Public Property Value As Object
        Get
            ' Even when the range covers several cells, this gives the first cell's value, unlike
            ' Excel, which gives a two-dimensional array of values.
            Dim row As SortedDictionary(Of Integer, Object) = Nothing
            Dim result As Object = Nothing
            If _sheet.Values.TryGetValue(_row1, row) Then row.TryGetValue(_column1, result)
            Return result
        End Get
        Set(ByVal v As Object)
            For r As Integer = _row1 To _row2
                If Not _sheet.Values.ContainsKey(r) Then _sheet.Values(r) = New SortedDictionary(Of Integer, Object)
                For c As Integer = _column1 To _column2
                    _sheet.Values(r)(c) = v
                Next
            Next
        End Set
    End Property

    Public Property NumberFormat As Object
    Public Property NumberFormatLocal As Object
    Public Property HorizontalAlignment As Integer
    Public Property VerticalAlignment As Integer
    Public Property WrapText As Boolean
    Public Property Pattern As Object
    Public ReadOnly Property Font As New Font()
    Public ReadOnly Property Interior As New Interior()

    Public ReadOnly Property Borders(ByVal index As Integer) As Border
        Get
            If Not _borders.ContainsKey(index) Then _borders(index) = New Border()
            Return _borders(index)
        End Get
    End Property

    Public ReadOnly Property EntireColumn As Range
        Get
            Return New Range(_sheet, 1, _column1, 1048576, _column2)
        End Get
    End Property

    ''' <summary>Merged cells are not kept: the values stay where they were written.</summary>
    Public Sub Merge()
    End Sub

    ''' <summary>Column widths are not kept.</summary>
    Public Sub AutoFit()
    End Sub

    ''' <summary>The block of filled cells around the first cell, bounded by empty rows and columns.</summary>
    Public ReadOnly Property CurrentRegion As Range
        Get
            Dim r1 As Integer = _row1, r2 As Integer = _row1, c1 As Integer = _column1, c2 As Integer = _column1
            Dim grown As Boolean = True
            While grown
                grown = False
                If r1 > 1 AndAlso _sheet.AnyValue(r1 - 1, r1 - 1, c1, c2) Then r1 -= 1 : grown = True
                If _sheet.AnyValue(r2 + 1, r2 + 1, c1, c2) Then r2 += 1 : grown = True
                If c1 > 1 AndAlso _sheet.AnyValue(r1, r2, c1 - 1, c1 - 1) Then c1 -= 1 : grown = True
                If _sheet.AnyValue(r1, r2, c2 + 1, c2 + 1) Then c2 += 1 : grown = True
            End While
            Return New Range(_sheet, r1, c1, r2, c2)
        End Get
    End Property

    Public ReadOnly Property Rows(ByVal index As Integer) As Range
        Get
            Return New Range(_sheet, _row1 + index - 1, _column1, _row1 + index - 1, _column2)
        End Get
    End Property
End Class

Public Class Font
    Public Property Bold As Boolean
End Class

Public Class Interior
    Public Property Color As Object
End Class

Public Class Border
    Public Property LineStyle As Integer
    Public Property Weight As Integer
End Class
