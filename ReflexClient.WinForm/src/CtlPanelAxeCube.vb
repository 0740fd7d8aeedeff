' Shows three stacked category panels for one cube axis, with report checkboxes whose visibility
' depends on whether the axis is the Variables dimension. Initialiser must run once after
' construction. It creates the panels, places and sizes them with the form's scale factors, adds
' them to Controls and initializes each with its index. Until then the array slots are Nothing, so
' Agencer, RAZ, Unselect and the queries would throw. The level queries count levels up to the
' last filled panel, and the two conversion functions shift between panel and level indexes.
Imports ReflexClient.Common

Public Class CtlPanelAxeCube

  'Panel de catégories obligtoire pour X, subtotal et Y
  Private WithEvents pan0 As CtlPanelCategorieCube
  Private WithEvents pan1 As CtlPanelCategorieCube
  Private WithEvents pan2 As CtlPanelCategorieCube

  Private _Dimension As eCubeDimension
  Public Property Dimension As eCubeDimension
    Get
      Return _Dimension
    End Get
    Set(ByVal value As eCubeDimension)
      _Dimension = value
    End Set
  End Property

  Private _frmCube As frmCube

  ''' <summary>
  ''' Three slots, indices 0 to 2. Every loop uses this array's upper bound, so an array assigned
  ''' through Cat changes how many panels are walked.
  ''' </summary>
  Private _pan_Cat(2) As CtlPanelCategorieCube
  Public Property Cat() As CtlPanelCategorieCube()
    Get
      Return _pan_Cat
    End Get
    Set(ByVal value As CtlPanelCategorieCube())
      _pan_Cat = value
    End Set
  End Property

  Public Sub New()

    ' Cet appel est requis par le concepteur.
    InitializeComponent()

    ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().

  End Sub

  Public Sub Initialiser(ByVal p_frmCube As frmCube, ByVal p_dimension As eCubeDimension)
    _frmCube = p_frmCube
    _Dimension = p_dimension

    pan2 = New CtlPanelCategorieCube
    pan1 = New CtlPanelCategorieCube
    pan0 = New CtlPanelCategorieCube

    _pan_Cat(0) = pan0
    _pan_Cat(1) = pan1
    _pan_Cat(2) = pan2

    pan0.Location = New Point(0, 0)
    ' The tops are 69 scaled pixels apart while each panel is 70 tall, so neighbours overlap by
    ' one pixel. With a YScaleFactor of 1 the tops are 0, 69 and 138.
    pan1.Location = New Point(0, 69 * _frmCube.YScaleFactor)
    pan2.Location = New Point(0, 138 * _frmCube.YScaleFactor)

    ' On the Variables axis the panels are named pan_C0 to pan_C2, are 242 wide and show the sum,
    ' cumulative and distribution boxes. Any other dimension uses pan_R names and a width of 340,
    ' and shows the sum and score boxes.
    If p_dimension = eCubeDimension.Variables Then
      For i As Integer = 0 To _pan_Cat.GetUpperBound(0)
        _pan_Cat(i).Name = "pan_C" & i.ToString
        _pan_Cat(i).Size = New Size(242 * _frmCube.XScaleFactor, 70 * _frmCube.YScaleFactor)
      Next
      Chk_Sum_Report.Visible = True
      _ChkSumReportVisible = True
      Chk_Cum_Report.Visible = True
      chk_Repartition_Report.Visible = True
      chk_RepartitionCum_Report.Visible = True
      chk_Score_Report.Visible = False
    Else
      For i As Integer = 0 To _pan_Cat.GetUpperBound(0)
        _pan_Cat(i).Name = "pan_R" & i.ToString
        _pan_Cat(i).Size = New Size(340 * _frmCube.XScaleFactor, 70 * _frmCube.YScaleFactor)
      Next
      Chk_Sum_Report.Visible = True
      _ChkSumReportVisible = True
      Chk_Cum_Report.Visible = False
      chk_Repartition_Report.Visible = False
      chk_RepartitionCum_Report.Visible = False
      chk_Score_Report.Visible = True
    End If

    Me.Controls.Add(pan0)
    Me.Controls.Add(pan1)
    Me.Controls.Add(pan2)

    For i As Integer = 0 To _pan_Cat.GetUpperBound(0)
      _pan_Cat(i).AllowDrop = True
      _pan_Cat(i).Initialiser(p_frmCube, p_dimension, i)
    Next

    f_Localiser()

  End Sub

  Public Sub Agencer()

    For i As Integer = 0 To _pan_Cat.GetUpperBound(0)
      _pan_Cat(i).Agencer()
    Next

  End Sub

  Public Sub RAZ()

    For i As Integer = 0 To _pan_Cat.GetUpperBound(0)
      _pan_Cat(i).RAZ()
    Next

    Chk_Sum_Report.Checked = False
    Chk_Cum_Report.Checked = False
    chk_Repartition_Report.Checked = False
    chk_RepartitionCum_Report.Checked = False
    chk_Score_Report.Checked = False

  End Sub

  Public Sub Unselect()

    For i As Integer = 0 To _pan_Cat.GetUpperBound(0)
      _pan_Cat(i).Unselect()
    Next

  End Sub


  ''' <summary>
  ''' Sum visibility applies on every dimension, but cumulative visibility only on Variables. Hiding
  ''' an option also unchecks it, so a hidden box cannot stay selected.
  ''' </summary>
  Public Sub Activate_Sum_Report(ByVal p_Sum_Visible As Boolean, ByVal p_Cum_Visible As Boolean)
    Chk_Sum_Report.Visible = p_Sum_Visible
    _ChkSumReportVisible = p_Sum_Visible
    If _Dimension = eCubeDimension.Variables Then
      Chk_Cum_Report.Visible = p_Cum_Visible
    End If
    If p_Sum_Visible = False Then Chk_Sum_Report.Checked = p_Sum_Visible
    If p_Cum_Visible = False Then Chk_Cum_Report.Checked = p_Cum_Visible
  End Sub

  Public Sub Activate_Score_Report(ByVal p_Visible As Boolean)
    chk_Score_Report.Visible = p_Visible
    If p_Visible = False Then chk_Score_Report.Checked = p_Visible
  End Sub

  Public Sub Activate_Repartition_Report(ByVal p_Visible As Boolean)
    If _Dimension = eCubeDimension.Variables Then
      chk_Repartition_Report.Visible = p_Visible
      chk_RepartitionCum_Report.Visible = p_Visible
      If p_Visible = False Then
        chk_Repartition_Report.Checked = p_Visible
        chk_RepartitionCum_Report.Checked = p_Visible
      End If
    End If
  End Sub

  ''' <summary>
  ''' Scans from the last panel downward and returns the highest filled index plus one. If only
  ''' panels 0 and 2 are filled, the result is 3, because gaps below do not lower it. The result is
  ''' 0 when no panel is filled.
  ''' </summary>
  Public Function Get_NbLevels() As Integer

    For i As Integer = _pan_Cat.GetUpperBound(0) To 0 Step -1
      If _pan_Cat(i).IsFilled Then Return i + 1
    Next

    Return 0

  End Function

  Public Function Contains_MeasureField() As Boolean

    Contains_MeasureField = False
    For i As Integer = 0 To _pan_Cat.GetUpperBound(0)
      If _pan_Cat(i).IsMeasureField Then
        Contains_MeasureField = True
        Exit For
      End If
    Next

  End Function

  ''' <summary>
  ''' Tests only the highest filled panel, at Get_NbLevels() - 1. Returns False when nothing is
  ''' filled.
  ''' </summary>
  Public Function Contains_MeasureField_LAST_CAT() As Boolean

    Contains_MeasureField_LAST_CAT = False
    Dim LVL_Last As Integer = Get_NbLevels()
    If LVL_Last > 0 Then
      If _pan_Cat(LVL_Last - 1).IsMeasureField Then
        Contains_MeasureField_LAST_CAT = True
      End If
    End If

  End Function

  Public Function Contains_MeasureField_NEXT() As Boolean

    Contains_MeasureField_NEXT = False
    For i As Integer = 0 To _pan_Cat.GetUpperBound(0)
      If _pan_Cat(i).IsMeasureField_NEXT Then
        Contains_MeasureField_NEXT = True
        Exit For
      End If
    Next

  End Function

  Public Function Contains_DateField() As Boolean

    Contains_DateField = False
    For i As Integer = 0 To _pan_Cat.GetUpperBound(0)
      If _pan_Cat(i).IsDateField Then
        Contains_DateField = True
        Exit For
      End If
    Next

  End Function
  ''' <summary>
  ''' Adds the number of empty slots above the last filled panel. With 2 of 3 levels filled, panel 0
  ''' maps to 3 - 2 + 0 = 1.
  ''' </summary>
  Public Function Convert_CatIndex_2_LevelIndex(ByVal p_CatIndex As Integer) As Integer
    Return _pan_Cat.Length - Get_NbLevels() + p_CatIndex
  End Function

  ''' <summary>
  ''' Inverse of the previous conversion. With 2 levels filled, level 1 maps back to 1 + 2 - 3 = 0.
  ''' </summary>
  Public Function Convert_LevelIndex_2_CatIndex(ByVal p_LevelIndex As Integer) As Integer
    Return p_LevelIndex + Get_NbLevels() - _pan_Cat.Length
  End Function
#Region "WebColor"
  ''' <summary>
  ''' Holds the visibility last assigned to Chk_Sum_Report by code. Control.Visible reads False
  ''' while a parent is hidden, but this field does not.
  ''' </summary>
  Private _ChkSumReportVisible As Boolean
  Public ReadOnly Property ChkSumReportVisible() As Boolean
    Get
      Return _ChkSumReportVisible
    End Get
  End Property
#End Region
#Region "Localisation"
  ''' <summary>
  ''' Each caption is fetched from g_Local with a resource key and a French label, so it must run
  ''' after the checkboxes exist.
  ''' </summary>
  Private Sub f_Localiser()
    Chk_Sum_Report.Text = g_Local.GetText(Asy.IdRes, "_#0472", "Total")
    Chk_Cum_Report.Text = g_Local.GetText(Asy.IdRes, "_#1202", "Total cumulé")
    chk_Repartition_Report.Text = g_Local.GetText(Asy.IdRes, "_#0525", "Répartition")
    chk_RepartitionCum_Report.Text = g_Local.GetText(Asy.IdRes, "_#1205", "Répartition cumulée")
    chk_Score_Report.Text = g_Local.GetText(Asy.IdRes, "_#1585", "Tendances")
  End Sub
#End Region

End Class
