' A DataGridView text column that turns raw cell values into display text according to a chosen
' kind: integer, decimal, date, minutes shown as hours, or plain text. FormatCell is the entry
' point. On first use, or after ColumnType, ThousandsVisible, LeftUnit or RightUnit change, it
' calls setFormato to build and cache a format string. It then hands the value to a helper for
' that kind, which applies the string with the VB Format function. DBNull, input that is not a
' number or date, hidden zeros and the MinDate value all yield empty text or a null marker.
Imports System.Windows.Forms
Imports System.ComponentModel


Public Class VSDataGridViewLiteSumBar

End Class
Public Class VSDataGridViewLiteTextBoxColumn
	Inherits DataGridViewTextBoxColumn

    Private components As System.ComponentModel.IContainer

	<System.Diagnostics.DebuggerNonUserCode()> _
	Public Sub New(ByVal Container As System.ComponentModel.IContainer)
		' Runs the parameterless constructor first, so InitializeComponent has created components
		' before the column is added to Container; a Nothing container makes Add throw.
		MyClass.New()

		'Required for Windows.Forms Class Composition Designer support
		Container.Add(Me)

	End Sub

	<System.Diagnostics.DebuggerNonUserCode()> _
	Public Sub New()
		MyBase.New()

		InitializeComponent()

	End Sub

	'Component overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()> _
	Protected Overrides Sub Dispose(ByVal disposing As Boolean)
		' components is released only on an explicit Dispose, not on the finalizer path.
		If disposing Then
			If Not (components Is Nothing) Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(disposing)
	End Sub

	'Required for Windows.Forms Class Composition Designer support
	<System.Diagnostics.DebuggerStepThrough()> _
	Private Sub InitializeComponent()
		components = New System.ComponentModel.Container()
	End Sub

#Region " Tipos "
	''' <summary>
	''' String, and any value outside the four kinds handled in FormatCell, falls through to Case
	''' Else there and is returned unformatted.
	''' </summary>
	Public Enum eTextBoxColumnType
		[String]
		[Integer]
		[Decimal]
		[Date]
		[MinTimeSpan]
	End Enum
#End Region
#Region " Campos "
	Private mv_boolThousandsVisible As Boolean = False
	Private mv_strLeftUnit As String = ""
	Private mv_strRightUnit As String = ""
	Private mv_strInternalFormat As String = ""
	''' <summary>
	''' Until ColumnType is set this holds the enum's zero member, String, so cells pass through
	''' unformatted.
	''' </summary>
	Private mv_columnType As eTextBoxColumnType
	Private mv_dataColumnType As Type
	Private mv_intDecimalDigits As Integer
	''' <summary>
	''' Cache flag for mv_strInternalFormat; False forces setFormato on the next FormatCell.
	''' </summary>
	Private mv_inicializado As Boolean = False
	''' <summary>
	''' Only ZeroYesHide is tested below; every other value lets zeros be formatted normally.
	''' </summary>
	Private mv_zeroValue As eTextBoxZero
	''' <summary>
	''' Compared for exact equality in FormatCellDate, so an unset MinDate hides cells holding
	''' Date's default value.
	''' </summary>
	Private mv_minDate As Date
	Private MVboolSumVisible As Boolean = False

	Private MVboolDBNullVisible As Boolean = False

#End Region

#Region " Property "

	Public Property ColumnType() As eTextBoxColumnType 'OK
		Get
			Return mv_columnType
		End Get
		Set(ByVal Value As eTextBoxColumnType)
			mv_columnType = Value
			mv_inicializado = False
		End Set
	End Property

	Public ReadOnly Property DataColumnType() As Type 'OK
		Get
			Return mv_dataColumnType
		End Get
	End Property

	Public Property DecimalDigits() As Integer 'OK
		Get
			Return mv_intDecimalDigits
		End Get
		Set(ByVal Value As Integer)
			' Accepts 0 to 10 inclusive; anything else, such as 12 or -1, becomes 0 rather than
			' the nearest bound.
			If Value >= 0 And Value <= 10 Then
				mv_intDecimalDigits = Value
			Else
				mv_intDecimalDigits = 0
			End If
		End Set
	End Property

	Public Property ZeroValue() As eTextBoxZero 'OK
		Get
			Return mv_zeroValue
		End Get
		Set(ByVal Value As eTextBoxZero)
			mv_zeroValue = Value
		End Set
	End Property

	Public Property ThousandsVisible() As Boolean
		Get
			Return mv_boolThousandsVisible
		End Get
		Set(ByVal Value As Boolean)
			' cambiamos el formato interno
			mv_boolThousandsVisible = Value
			mv_inicializado = False
		End Set
	End Property

	Public Property SumVisible() As Boolean
		Get
			Return MVboolSumVisible
		End Get
		Set(value As Boolean)
			MVboolSumVisible = value
		End Set
	End Property

	Public Property LeftUnit() As String
		Get
			Return mv_strLeftUnit
		End Get
		Set(ByVal Value As String)
			mv_strLeftUnit = Value
			mv_inicializado = False
		End Set
	End Property

	Public Property RightUnit() As String
		Get
			Return mv_strRightUnit
		End Get
		Set(ByVal Value As String)
			mv_strRightUnit = Value
			mv_inicializado = False
		End Set
	End Property

	Public Property MinDate() As Date 'OK
		Get
			Return mv_minDate
		End Get
		Set(ByVal Value As Date)
			mv_minDate = Value
		End Set
	End Property

	Public Property DBNullVisible() As Boolean
		Get
			Return MVboolDBNullVisible
		End Get
		Set(value As Boolean)
			MVboolDBNullVisible = value
		End Set
	End Property

#End Region

#Region " Funciones "

    Public Function FormatCell(ByRef p_value As Object) As String 'OK
        Dim l_value As String

        ' The format is built once and cached. Only ColumnType, ThousandsVisible, LeftUnit and
        ' RightUnit clear this flag, so other setters take effect only while it is still False.
        If Not mv_inicializado Then ' esto evita hacer el formateo en cada Format
            Call setFormato()
        End If

        ' The null check comes after setFormato, so the cache is built even when the first cell
        ' seen is DBNull.
        If IsDBNull(p_value) Then
            If Me.DBNullVisible = True Then
                Return "<NULO>"
            Else
                Return ("")
            End If
        End If

        Select Case mv_columnType
            Case eTextBoxColumnType.Decimal
                l_value = FormatCellDec(p_value)
            Case eTextBoxColumnType.Integer
                l_value = FormatCellInt(p_value)
            Case eTextBoxColumnType.MinTimeSpan
                l_value = FormatCellMinTimeSpan(p_value)
            Case eTextBoxColumnType.Date
                l_value = FormatCellDate(p_value)
            Case Else
                l_value = p_value
        End Select
        Return l_value
    End Function

    Private Sub setFormato() 'OK

        ' A format on DefaultCellStyle overrides every column setting, including units and
        ' thousands. This branch exits before the flag is set, so the style is re-read on every
        ' call.
        If Not (DefaultCellStyle.Format.Length = 0) Then ' ya tiene formato asociado
            mv_strInternalFormat = DefaultCellStyle.Format
            Exit Sub
        End If

        Select Case mv_columnType
            Case eTextBoxColumnType.Integer
                If mv_boolThousandsVisible Then
                    mv_strInternalFormat = String.Concat("#,##0")
                Else
                    mv_strInternalFormat = String.Concat("0")
                End If
                If mv_strLeftUnit.Length > 0 Then
                    ' The unit is prepended with an extra "#". For example, LeftUnit "$" with
                    ' thousands shown gives "$##,##0".
                    mv_strInternalFormat = "" & mv_strLeftUnit & "#" & mv_strInternalFormat
                End If
                ' agregamos la unidad derecha
                If mv_strRightUnit.Length > 0 Then
                    mv_strInternalFormat &= "" & mv_strRightUnit & ""
                End If
            Case eTextBoxColumnType.Decimal
                If mv_boolThousandsVisible Then
                    ' The pattern is padded with zeros up to the requested digit count. With
                    ' DecimalDigits 2, "#,##0." grows to eight characters, "#,##0.00", and "0."
                    ' grows to four, "0.00".
                    mv_strInternalFormat = ("#,##0.").PadRight((mv_intDecimalDigits + 6), "0")
                Else
                    mv_strInternalFormat = ("0.").PadRight((mv_intDecimalDigits + 2), "0")
                End If
                If mv_strLeftUnit.Length > 0 Then
                    mv_strInternalFormat = "" & mv_strLeftUnit & "#" & mv_strInternalFormat
                End If
                ' agregamos la unidad derecha
                If mv_strRightUnit.Length > 0 Then
                    mv_strInternalFormat &= "" & mv_strRightUnit & ""
                End If
            Case eTextBoxColumnType.Date
                ' A fixed day-month-year pattern; units, thousands and DecimalDigits do not apply
                ' to dates.
                mv_strInternalFormat = "dd/MM/yyyy"

            Case Else
                ' String and MinTimeSpan get an empty format; FormatCellMinTimeSpan builds its own
                ' text and never reads it.
                mv_strInternalFormat = ""
        End Select
        mv_inicializado = True
    End Sub

    Private Function FormatCellInt(ByVal value As Object) As String 'OK
        Dim l_valueInt As Integer

        If Not IsNumeric(value) Then
            Return ""
        Else
            ' CInt rounds to the nearest even integer, so 2.5 becomes 2, and it throws
            ' OverflowException outside the Integer range.
            l_valueInt = CInt(value)
            ' The test runs after rounding, so 0.4 becomes 0 and is hidden under ZeroYesHide.
            If l_valueInt = 0 Then
                If mv_zeroValue = eTextBoxZero.ZeroYesHide Then
                    Return ""
                End If
            End If
        End If

        Return Format(l_valueInt, mv_strInternalFormat)

    End Function

    Private Function FormatCellDec(ByVal value As Object) As String 'OK
        Dim l_valueDec As Decimal

        If Not IsNumeric(value) Then
            Return ""
        Else
            l_valueDec = CDec(value)
            If l_valueDec = 0 Then
                If mv_zeroValue = eTextBoxZero.ZeroYesHide Then
                    Return ""
                End If
            End If
        End If

        Return Format(l_valueDec, mv_strInternalFormat)
    End Function

    Private Function FormatCellDate(ByVal value As Object) As String 'OK

        Dim l_date As Date
        If Not IsDate(value) Then
            Return ""
        Else
            l_date = CDate(value)
            ' The comparison includes the time of day, so only an exact match with MinDate is
            ' blanked.
            If l_date = mv_minDate Then
                Return ""
            End If
        End If
        Return Format(l_date, mv_strInternalFormat)

    End Function

    Private Function FormatCellMinTimeSpan(ByVal value As Object) As String 'OK

        If Not IsNumeric(value) Then
            Return ""
        End If
        Dim l_valueDec As Decimal = CDec(value)
        If l_valueDec = 0 Then
            If mv_zeroValue = eTextBoxZero.ZeroYesHide Then
                Return ""
            End If
        End If
        ' Whole days are folded into the hour count and seconds are dropped. For example, 135
        ' minutes gives "2:15 hs", 1500 minutes gives 25 hours and "25:00 hs", and 45 minutes
        ' gives "45 hs".
        Dim l_ts As TimeSpan = TimeSpan.FromMinutes(l_valueDec)
        Dim l_hours As Integer
        l_hours = (l_ts.Days * 24) + l_ts.Hours
        If l_hours > 0 Then
            Return l_hours & ":" & l_ts.Minutes.ToString.PadLeft(2, "0") & " hs"
        Else
            Return l_ts.Minutes & " hs"
        End If

    End Function

#End Region


End Class
