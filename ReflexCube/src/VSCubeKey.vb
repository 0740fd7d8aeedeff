Imports ReflexClient.Common

''' <summary>
''' Clé d'un élément d'axe : code (valeur de la colonne du cube) et libellé. Le libellé d'un calcul
''' peut compter plusieurs segments, un par niveau d'en-tête, séparés par SegmentSeparator.
''' </summary>
Public Class VSCubeKey
    Implements ICloneable

    ''' <summary>Séparateur des segments d'un libellé (un segment par niveau d'en-tête).</summary>
    Friend Const SegmentSeparator As String = "ç"
    ''' <summary>Séparateur des branches d'un même texte.</summary>
    Friend Const BranchSeparator As String = vbTab

    Private m_Group As VSCubeHeaderGroup
    Private m_Code As String
    Private m_Text As String
    Private m_GenericText As String

    Public Sub New()
        Me.New(CType(Nothing, VSCubeHeaderGroup))
    End Sub

    Public Sub New(ByVal p_Group As VSCubeHeaderGroup)
        m_Group = p_Group
        m_Code = ""
        m_Text = ""
        m_GenericText = ""
    End Sub

    Public Sub New(ByVal p_Code As String, ByVal p_Text As String)
        Me.New(CType(Nothing, VSCubeHeaderGroup))
        m_Code = p_Code
        m_Text = p_Text
    End Sub

    ''' <summary>Groupe d'en-tête auquel la clé appartient.</summary>
    Public Property Group() As VSCubeHeaderGroup
        Get
            Return m_Group
        End Get
        Set(ByVal value As VSCubeHeaderGroup)
            m_Group = value
        End Set
    End Property

    Public Property Code() As String
        Get
            Return m_Code
        End Get
        Set(ByVal value As String)
            m_Code = value
        End Set
    End Property

    Public Property Text() As String
        Get
            Return m_Text
        End Get
        Set(ByVal value As String)
            m_Text = value
        End Set
    End Property

    ''' <summary>Libellé générique (sans les compléments de BuildText) ; le libellé à défaut.</summary>
    Public Property GenericText() As String
        Get
            Return If(String.IsNullOrEmpty(m_GenericText), m_Text, m_GenericText)
        End Get
        Set(ByVal value As String)
            m_GenericText = value
        End Set
    End Property

    ''' <summary>Libellé sur une ligne, segments et branches remplacés par "|".</summary>
    Public ReadOnly Property CondensedText() As String
        Get
            Return m_Text.Replace(BranchSeparator, "|").Replace(SegmentSeparator, "|")
        End Get
    End Property

    Public Overridable Sub Copy(ByVal p_Source As VSCubeKey)
        m_Group = p_Source.Group
        m_Code = p_Source.Code
        m_Text = p_Source.Text
        m_GenericText = p_Source.m_GenericText
    End Sub

    Public Overridable Function Clone() As Object Implements ICloneable.Clone
        Dim l_Key As New VSCubeKey
        l_Key.Copy(Me)
        Return l_Key
    End Function

    ''' <summary>
    ''' Libellé selon le mode d'affichage du niveau ; un niveau calculé affiche son libellé seul.
    ''' Sans libellé, le code (entre crochets quand le niveau a une colonne d'affichage).
    ''' </summary>
    Private Function BuildLabel(ByVal p_TitleDisplay As eCubeTitleDisplay, ByVal p_WithDisplayField As Boolean) As String
        If m_Group IsNot Nothing AndAlso m_Group.Header IsNot Nothing AndAlso m_Group.Header.IsLevelCalc Then
            p_TitleDisplay = eCubeTitleDisplay.Empty
        End If

        Select Case p_TitleDisplay
            Case eCubeTitleDisplay.Code
                Return m_Code
            Case eCubeTitleDisplay.NameAndCode
                If m_Text.Length = 0 Then Return m_Code
                Return m_Text & " [" & m_Code & "]"
            Case eCubeTitleDisplay.CodeAndName
                If m_Text.Length = 0 Then Return m_Code
                Return "[" & m_Code & "] " & m_Text
            Case Else
                If m_Text.Length > 0 Then Return m_Text
                If p_WithDisplayField Then Return "[" & m_Code & "]"
                Return m_Code
        End Select
    End Function

    Public Function GetLabel() As String
        Return GetLabel(eCubeTitleDisplay.Empty, False, vbNewLine)
    End Function

    ''' <summary>Libellé, ses segments et branches séparés par p_LineBreak.</summary>
    Public Function GetLabel(ByVal p_TitleDisplay As eCubeTitleDisplay, ByVal p_WithDisplayField As Boolean, ByVal p_LineBreak As String) As String
        Return BuildLabel(p_TitleDisplay, p_WithDisplayField).Replace(SegmentSeparator, p_LineBreak).Replace(BranchSeparator, p_LineBreak)
    End Function

    ''' <summary>Branches du texte.</summary>
    Public Function GetTextSegments() As String()
        Return m_Text.Split(New String() {BranchSeparator}, StringSplitOptions.None)
    End Function

    ''' <summary>Segments du libellé (un par niveau d'en-tête).</summary>
    Public Function GetLabelSegmentTab(ByVal p_TitleDisplay As eCubeTitleDisplay, ByVal p_WithDisplayField As Boolean) As String()
        Return BuildLabel(p_TitleDisplay, p_WithDisplayField).Split(New String() {SegmentSeparator}, StringSplitOptions.None)
    End Function

    ''' <summary>
    ''' Segment p_Index du libellé ; pour le dernier niveau découpé (p_IsLast), ce segment et
    ''' les suivants, séparés par p_LineBreak.
    ''' </summary>
    Public Function GetLabelSegment(ByVal p_TitleDisplay As eCubeTitleDisplay, ByVal p_WithDisplayField As Boolean, ByVal p_LineBreak As String,
                                    ByVal p_Index As Integer, ByVal p_IsLast As Boolean) As String
        Dim l_Segments() As String = GetLabelSegmentTab(p_TitleDisplay, p_WithDisplayField)
        If p_Index < 0 OrElse p_Index > l_Segments.GetUpperBound(0) Then Return ""
        If Not p_IsLast Then Return l_Segments(p_Index).Replace(BranchSeparator, p_LineBreak)
        Return String.Join(p_LineBreak, l_Segments, p_Index, l_Segments.Length - p_Index).Replace(BranchSeparator, p_LineBreak)
    End Function

    ''' <summary>Fait des deux premières branches du texte un premier segment.</summary>
    Public Sub Paste2FirstSegments()
        Dim l_Segments() As String = GetTextSegments()
        If l_Segments.Length < 2 Then Exit Sub
        m_Text = l_Segments(0) & SegmentSeparator & l_Segments(1)
        For i As Integer = 2 To l_Segments.GetUpperBound(0)
            m_Text &= BranchSeparator & l_Segments(i)
        Next
    End Sub

    ''' <summary>
    ''' Libellé d'un calcul : p_Text, suivi des compléments non vides de p_TextAfter, chacun dans
    ''' un segment. Le libellé générique reçoit les mêmes compléments.
    ''' </summary>
    Public Sub BuildText(ByVal p_UpFieldName As String, ByVal p_Code As String, ByVal p_Calc As VSCubeCalc, ByVal p_Text As String, ByVal p_TextAfter() As String)
        m_GenericText = p_Text
        m_Text = p_Text
        If p_TextAfter Is Nothing Then Exit Sub
        For Each l_After As String In p_TextAfter
            If String.IsNullOrEmpty(l_After) Then Continue For
            m_Text &= SegmentSeparator & l_After
            m_GenericText &= SegmentSeparator & l_After
        Next
    End Sub

End Class
