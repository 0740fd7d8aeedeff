' Builds delimited text rows one field at a time and writes them to a UTF-8 file. A constructor
' opens the file right away, AddValue and AddDate append formatted field text to a pending row,
' NewLine joins that row with the separator and writes it, and Close writes any pending row and
' releases the stream. Decimal and Double fields use a culture chosen at construction, giving
' either a comma or a point as the decimal mark.
Imports System.IO
Imports System.Text
Public Class VSCtlCSVStreamWriter
    Inherits Object

#Region "Members"

    Private m_Path As String
    ''' <summary>
    ''' Close sets this to Nothing, so NewLine writes nothing after Close and only clears the
    ''' pending row.
    ''' </summary>
    Private m_Stream As StreamWriter
    Private m_Separator As String
    Private m_DecimalCulture As System.Globalization.CultureInfo
    ''' <summary>
    ''' Already formatted and quoted fields of the row being built; NewLine empties it.
    ''' </summary>
    Private m_ContentLine As List(Of String)

#End Region

#Region "Constructors"

    Public Sub New(ByVal p_Path As String, ByVal p_Separator As String, ByVal p_DecimalPointIsComma As Boolean)
        InitialiseMembers(p_Path, p_Separator)
        SetDecimalPoint(p_DecimalPointIsComma)
    End Sub

    Public Sub New(ByVal p_Path As String, ByVal p_Separator As String)
        InitialiseMembers(p_Path, p_Separator)
        ' A ";" separator selects comma decimals, so 1.5 is written as 1,5; any other separator
        ' gives 1.5.
        If p_Separator = ";" Then
            SetDecimalPoint(True)
        Else
            SetDecimalPoint(False)
        End If
    End Sub
#End Region

#Region "Properties"

    Public ReadOnly Property Path() As Object
        Get
            Return m_Path
        End Get
    End Property

    Public Property Separator() As String
        Get
            Return m_Separator
        End Get
        Set(ByVal value As String)
            ' A new separator applies to the next NewLine join, including fields already pending,
            ' but quoting decisions already made keep the old separator.
            m_Separator = value
        End Set
    End Property

#End Region

#Region "Methodes"

    Private Sub InitialiseMembers(ByVal p_Path As String, ByVal p_Separator As String)
        m_Path = p_Path
        ' Append is False, so an existing file at this path is overwritten as soon as the object
        ' is created.
        m_Stream = New StreamWriter(p_Path, False, System.Text.Encoding.UTF8)
        m_Separator = p_Separator
        m_ContentLine = New List(Of String)
        Return
    End Sub

    Private Sub SetDecimalPoint(ByVal p_DecimalPointIsComma As Boolean)
        If p_DecimalPointIsComma Then
            m_DecimalCulture = System.Globalization.CultureInfo.CreateSpecificCulture("de-DE")
            Return
        End If
        m_DecimalCulture = System.Globalization.CultureInfo.InvariantCulture
        Return
    End Sub

    Public Sub AddValue(ByVal Value As Int32)
        ' Integers and Booleans use default ToString; Boolean gives True or False.
        m_ContentLine.Add(Value.ToString())
        Return
    End Sub

    Public Sub AddValue(ByVal Value As Int64)
        m_ContentLine.Add(Value.ToString())
        Return
    End Sub

    Public Sub AddValue(ByVal Value As Decimal)
        m_ContentLine.Add(Value.ToString(m_DecimalCulture))
        Return
    End Sub

    Public Sub AddValue(ByVal Value As Double)
        m_ContentLine.Add(Value.ToString(m_DecimalCulture))
        Return
    End Sub

    Public Sub AddValue(ByVal Value As Boolean)
        m_ContentLine.Add(Value.ToString())
        Return
    End Sub

    Public Sub AddValue(ByVal Value As DateTime)
        AddDate(Value, True)
        Return
    End Sub

    Public Sub AddDate(ByVal Value As DateTime, ByVal p_DateAndTime As Boolean)
        If p_DateAndTime Then
            ' Dates use a fixed day.month.year pattern and are never quoted.
            m_ContentLine.Add(Value.ToString("dd.MM.yyyy HH:mm:ss"))
            Return
        End If
        m_ContentLine.Add(Value.ToString("dd.MM.yyyy"))
        Return
    End Sub

    Public Sub AddValue(ByVal Value As String)
        ' Value must not be Nothing. Text is quoted only when it contains the separator or a line
        ' break, or starts with a quote, and inner quotes are doubled, so a"b stays a"b but "x becomes """x".
        If Value.Contains(m_Separator) OrElse Value.Contains(vbCr) OrElse Value.Contains(vbLf) OrElse Value.StartsWith("""") Then
            m_ContentLine.Add("""" & Value.Replace("""", """""") & """")
            Return
        End If
        m_ContentLine.Add(Value)
        Return
    End Sub

    Public Sub NewLine()
        If Not m_Stream Is Nothing Then
            ' An empty row writes nothing, so repeated NewLine calls do not produce blank lines.
            If m_ContentLine.Count > 0 Then
                m_Stream.WriteLine(String.Join(m_Separator, m_ContentLine.ToArray()))
            End If
        End If
        m_ContentLine.Clear()
        Return
    End Sub

    Public Sub Close()
        Dim NumberOfElements As Integer = m_ContentLine.Count
        ' The first pass writes the pending row; later passes find the list empty and write
        ' nothing.
        For i As Integer = 0 To NumberOfElements - 1
            NewLine()
        Next
        If Not m_Stream Is Nothing Then
            ' Closing flushes buffered text to the file.
            m_Stream.Close()
            m_Stream.Dispose()
            m_Stream = Nothing
        End If
        Return
    End Sub

#End Region

End Class
