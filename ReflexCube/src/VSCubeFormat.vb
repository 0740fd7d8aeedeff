' Stores how a measure's numbers are displayed (style, zero and sign modes, left and right unit
' texts, decimal count) and builds format strings from them. Set_FormatString builds FormatString
' from DecimalDigits and the unit texts. Set_ExcelFormatString builds a locale Excel format and an
' invariant one from the style, RightUnit and DecimalDigits. The built strings are not refreshed
' when their inputs change, so callers set units and digits first and then call a builder.
Option Strict On
Option Explicit On
Option Compare Binary

Imports System.Globalization
Imports ReflexClient.Common


Partial Public Class VSCubeFormat

	Implements ICloneable
	
	'--- Style de mesure
	Private m_StyleMesure As eCubeStyleMesure
	
	'--- Affichage des zéros
	Private m_Zero As eCubeZero
	
	'--- affichage des signes
	Private m_Sign As eCubeSign
	
	'--- Unite gauche (ex.:$$... 34.52$$)
	Private m_LeftUnit As String
	Private m_RightUnit As String
	
	'--- Nb de chiffres apres la virgule (Valeurs, Ecarts2, PCR, etc)
	Private m_DecimalDigits As Integer
	
	'--- Format final ("% ##0.00;% -##0.00;% 0.00") etc...
	Private m_FormatString As String = ""
	
	'--- Format Excel ("$* ##0.00_-;$* -##0.00_-;$* 0.00_-")
	Private m_ExcelFormat As String
    '--- Format EXCEL Invariant (English-Us: ex:($* ##0.00_-;»-$* ##0.00_-;$* "-"??_-)
    Private m_ExcelInvFormat As String
	
	''' <summary>
	''' Units start as empty strings rather than Nothing because Set_FormatString reads their
	''' Length.
	''' </summary>
	Public Sub New(ByVal p_StyleMesure As eCubeStyleMesure)
		MyBase.New()
		m_StyleMesure = p_StyleMesure
		m_Zero = eCubeZero.cz_Normal
		m_Sign = eCubeSign.cs_Normal
		m_LeftUnit = ""
		m_RightUnit = ""
		m_DecimalDigits = 1
		m_FormatString = ""
		m_ExcelFormat = ""
		m_ExcelInvFormat = ""
	End Sub
	
    Public ReadOnly Property StyleMesure() As eCubeStyleMesure
        Get
            Return m_StyleMesure
        End Get
    End Property

    Public Property DecimalDigits() As Integer
        Get
            Return m_DecimalDigits
        End Get
        Set(ByVal Value As Integer)
            ' Values outside 0 to 10 are replaced by 0, so 12 or -1 both give no decimals; the
            ' constructor's default of 1 does not pass through here.
            If (Value >= 0) And (Value <= 10) Then
                m_DecimalDigits = Value
            Else
                m_DecimalDigits = 0
            End If
        End Set
    End Property
	
	Public Property LeftUnit() As String
		Get
            Return m_LeftUnit
		End Get
		Set(ByVal Value As String)
			m_LeftUnit = Value
		End Set
	End Property
	
	Public Property RightUnit() As String
		Get
            Return m_RightUnit
		End Get
		Set(ByVal Value As String)
			m_RightUnit = Value
		End Set
	End Property
	
	Public Property Zero() As eCubeZero
		Get
			Zero = m_Zero
		End Get
		Set(ByVal Value As eCubeZero)
			m_Zero = Value
		End Set
	End Property
	
	Public Property Sign() As eCubeSign
		Get
			Sign = m_Sign
		End Get
		Set(ByVal Value As eCubeSign)
			m_Sign = Value
		End Set
	End Property
	
	Public ReadOnly Property FormatString() As String
		Get
			FormatString = m_FormatString
		End Get
	End Property
	
	Public Property ExcelFormat() As String
		Get
			ExcelFormat = m_ExcelFormat
		End Get
		Set(ByVal Value As String)
			m_ExcelFormat = Value
		End Set
	End Property
	
    Public Property ExcelInvariantFormat() As String
        Get
            Return m_ExcelInvFormat
        End Get
        Set(ByVal Value As String)
            m_ExcelInvFormat = Value
        End Set
    End Property

    Public Sub Set_FormatString()
        ' Starts over with DecimalDigits + 4 copies of the character with code &H30, for example 6
        ' characters for 2 digits, so repeated calls never accumulate.
        m_FormatString = New String("".PadRight(m_DecimalDigits + 4, Chr(CInt("&H30"))).ToCharArray())

        '--- gère ici les unités
        If Not m_LeftUnit.Length = 0 Then
            ' Appends one @ per LeftUnit character, then puts the unit in double quotes between &
            ' signs at the front.
            For v_ind As Integer = 0 To m_LeftUnit.Length - 1
                m_FormatString &= "@"
            Next
            m_FormatString = "&" & Chr(34) & m_LeftUnit & Chr(34) & "&" & m_FormatString
        End If
        ' The second section starts with a quoted minus; RightUnit, when present, is appended only
        ' to this section, again padded with one @ per character.
        m_FormatString &= ";&" & Chr(34) & "-" & Chr(34) & "&"
        If Not m_RightUnit.Length = 0 Then
            For v_ind As Integer = 0 To m_RightUnit.Length - 1
                m_FormatString &= "@"
            Next
            m_FormatString &= "&" & Chr(34) & m_RightUnit & Chr(34) & "&"
        End If
        '--- pour la positive et nulle
        m_FormatString &= ";&" & Chr(34) & "" & Chr(34) & "&"
    End Sub

    Public Sub Set_ExcelFormatString(ByVal p_SepMilliers As String, ByVal p_PointDecimal As String)
        ' Stays empty unless the style is csm_Valeurs or csm_Quantites, where it becomes an
        ' escaped space, RightUnit and an & appended after each number section.
        Dim v_Unites As String = String.Empty
        Dim v_Decimales As String
        Dim v_ExSepDecimal As String
        Dim v_ExSepMillier As String

        '--- Construction des unités pour Excel
        If m_StyleMesure = eCubeStyleMesure.csm_Valeurs OrElse m_StyleMesure = eCubeStyleMesure.csm_Quantites Then v_Unites = "\ " & m_RightUnit & Chr(38)
        
        '--- Récup séparateurs invariants
        v_ExSepDecimal = NumberFormatInfo.InvariantInfo.NumberDecimalSeparator
        ' The invariant separators (period and comma) feed only ExcelInvariantFormat, while the
        ' caller's separators feed ExcelFormat.
        v_ExSepMillier = NumberFormatInfo.InvariantInfo.NumberGroupSeparator

        '--- Si Ecarts ou Bilan stricte, cas particulier pour Excel
        If m_StyleMesure = eCubeStyleMesure.csm_Ecarts Then
            ' For csm_Ecarts both formats are just a quoted decimal separator, and the digit
            ' branches are skipped.
            m_ExcelFormat = """"c & p_PointDecimal & """"
            m_ExcelInvFormat = """"c & v_ExSepDecimal & """"
            Exit Sub
        ElseIf m_StyleMesure = eCubeStyleMesure.csm_BilanStricte Then
            ' csm_BilanStricte uses one fixed whole-number pattern, ignoring DecimalDigits, units
            ' and the given separators.
            m_ExcelFormat = Chr(38) & "#,##0_ ;\-" & Chr(38) & "#,##0\ "
            m_ExcelInvFormat = Chr(38) & "#,##0_ ;\-" & Chr(38) & "#,##0\ "
            Exit Sub
        End If

        '--- Sans decimales
        If m_DecimalDigits = 0 Then

            v_Decimales = """" & p_SepMilliers & """" & "## " & """" & p_SepMilliers & """" & "## " & """" & p_SepMilliers & """" & "##0"

            ' Without decimals the zero section holds only the units, so a zero shows no digits.
            m_ExcelFormat = v_Decimales & v_Unites & ";" & "-" & v_Decimales & v_Unites & ";" & v_Unites
            '--- Format compatible (English-us)
            v_Decimales = """" & v_ExSepMillier & """" & "## " & """" & v_ExSepMillier & """" & "## " & """" & v_ExSepMillier & """" & "##0"

            m_ExcelInvFormat = v_Decimales & v_Unites & ";" & "-" & v_Decimales & v_Unites & ";" & v_Unites
          
        Else
            'With decimales
            v_Decimales = """" & p_SepMilliers & """" & "## " & """" & p_SepMilliers & """" & "## " & """" & p_SepMilliers & """" & "##0" & p_PointDecimal & StrDup(m_DecimalDigits, "0")

            ' Here the zero section repeats the full pattern; for 2 digits and a comma decimal
            ' point the pattern ends in ##0,00.
            m_ExcelFormat = v_Decimales & v_Unites & ";" & "-" & v_Decimales & v_Unites & ";" & v_Decimales & v_Unites
            '--- Format compatible (English-us)
            v_Decimales = """" & v_ExSepMillier & """" & "## " & """" & v_ExSepMillier & """" & "## " & """" & v_ExSepMillier & """" & "##0" & v_ExSepDecimal & StrDup(m_DecimalDigits, "0")
           
            ' Same three sections as ExcelFormat; only the separators differ.
            m_ExcelInvFormat = v_Decimales & v_Unites & ";" & "-" & v_Decimales & v_Unites & ";" & v_Decimales & v_Unites
            
        End If
    End Sub

    ''' <summary>
    ''' Copies every field, including the read-only style and the built strings, so the copy needs
    ''' no rebuild.
    ''' </summary>
    Public Overridable Sub Copy(ByVal p_Source As VSCubeFormat)
        m_StyleMesure = p_Source.StyleMesure
        m_Zero = p_Source.Zero
        m_Sign = p_Source.Sign
        m_LeftUnit = p_Source.LeftUnit
        m_RightUnit = p_Source.RightUnit
        m_DecimalDigits = p_Source.DecimalDigits
        m_FormatString = p_Source.FormatString
        m_ExcelFormat = p_Source.ExcelFormat
        m_ExcelInvFormat = p_Source.ExcelInvariantFormat
    End Sub

Public Overridable Function Clone() As Object Implements System.ICloneable.Clone
    Dim v_Result As New VSCubeFormat(Me.m_StyleMesure)
    v_Result.Copy(Me)
    Return v_Result
End Function
End Class
