' Works out how chart values of a cube measure are scaled and labelled, and holds a set of untyped
' table border settings for styled export. The chart unit constructor picks a symbol, label,
' decimal count and divisor from the measure style. Corriger_Unite may then switch to the divided
' unit, and Corriger_Valeurs applies the divisor, so Corriger_Unite must run first for divisions
' that depend on the data. Calculer_MinMax gathers bounds and a decimals flag across calls into
' shared instance state.
Imports Common.Constantes
Imports ReflexClient.Common
Imports ReflexClient.Reflex
Imports ClosedXML.Excel
Imports System.Runtime.InteropServices
Imports System.Windows.Forms.DataVisualization.Charting
Partial Public Class claWinCube
 
    Partial Public Class ClaExportooStyle

        ''' <summary>
        ''' Border settings are typed as Object, so the setters below accept any value without
        ''' checking it.
        ''' </summary>
        Private _TableBorder_Bas_F As Object
        Private _TableBorder_Gauche_M_Bas_M As Object
        Private _TableBorder_Bas_M As Object
        Private _TableBorder_Droite_F As Object
        Private _TableBorder_Droite_F_Haut_M As Object
        Private _TableBorder_Droite_M As Object
        Private _TableBorder_Droite_M_Haut_M As Object
        Private _TableBorder_Haut_F As Object
        Private _TableBorder_Haut_M As Object
        ''' <summary>
        ''' Holds 0 until a caller assigns it.
        ''' </summary>
        Private _FormatId_String As Integer

        Public Property TableBorder_Bas_F As Object
            Get
                Return _TableBorder_Bas_F
            End Get
            Set(value As Object)
                _TableBorder_Bas_F = value
            End Set
        End Property

        Public Property TableBorder_Gauche_M_Bas_M As Object
            Get
                Return _TableBorder_Gauche_M_Bas_M
            End Get
            Set(value As Object)
                _TableBorder_Gauche_M_Bas_M = value
            End Set
        End Property

        Public Property TableBorder_Bas_M As Object
            Get
                Return _TableBorder_Bas_M
            End Get
            Set(value As Object)
                _TableBorder_Bas_M = value
            End Set
        End Property

        Public Property TableBorder_Droite_F As Object
            Get
                Return _TableBorder_Droite_F
            End Get
            Set(value As Object)
                _TableBorder_Droite_F = value
            End Set
        End Property

        Public Property TableBorder_Droite_F_Haut_M As Object
            Get
                Return _TableBorder_Droite_F_Haut_M
            End Get
            Set(value As Object)
                _TableBorder_Droite_F_Haut_M = value
            End Set
        End Property

        Public Property TableBorder_Droite_M As Object
            Get
                Return _TableBorder_Droite_M
            End Get
            Set(value As Object)
                _TableBorder_Droite_M = value
            End Set
        End Property

        Public Property TableBorder_Droite_M_Haut_M As Object
            Get
                Return _TableBorder_Droite_M_Haut_M
            End Get
            Set(value As Object)
                _TableBorder_Droite_M_Haut_M = value
            End Set
        End Property

        Public Property TableBorder_Haut_F As Object
            Get
                Return _TableBorder_Haut_F
            End Get
            Set(value As Object)
                _TableBorder_Haut_F = value
            End Set
        End Property

        Public Property TableBorder_Haut_M As Object
            Get
                Return _TableBorder_Haut_M
            End Get
            Set(value As Object)
                _TableBorder_Haut_M = value
            End Set
        End Property

        Public Property FormatId_String As Integer
            Get
                Return _FormatId_String
            End Get
            Set(value As Integer)
                _FormatId_String = value
            End Set
        End Property

    End Class

End Class

''' <summary>
''' Holds one measure's display unit and the scaling state that its correction and min/max methods
''' update in place.
''' </summary>
Public Class claWinCubeChartUnit

#Region "Variables"

  Private _Id_Style As eCubeStyleMesure
  Private _Flag_Diviser_valeurs As Boolean = False
  Private _Diviseur As Integer = 1
  ''' <summary>
  ''' A value strictly above this ceiling turns on division; the default Integer.MaxValue is never
  ''' exceeded by a Double that fits the check in practice.
  ''' </summary>
  Private _Plafond_unite As Integer = Integer.MaxValue
  Private _Symbole_Unite_divisee As String = ""
  Private _Lib_Unite_divisee As String = ""

  ''' <summary>
  ''' The constructor always overwrites this with the symbol passed in.
  ''' </summary>
  Private _Symbole_Devise As String = "€" ' pas de dollar
  Private _Symbole_Unite As String = ""
  Private _Lib_Unite As String = ""

  ''' <summary>
  ''' Both bounds start at 0, so 0 is always inside the range: values 5 and 8 give Min 0 and Max 8.
  ''' </summary>
  Private _Valeur_Max As Double = 0
  Private _Valeur_Min As Double = 0

  Private _Flag_Contient_Decimales As Boolean = False

  Private _Nb_Decimales As Integer = 0

#End Region

#Region "Propriétés Publiques"


  Public ReadOnly Property Id_Style As eCubeStyleMesure
    Get
      Return _Id_Style
    End Get
  End Property

  Public ReadOnly Property Symbole_Devise As String
    Get
      Return _Symbole_Devise
    End Get
  End Property

  Public ReadOnly Property Symbole_Unite As String
    Get
      Return _Symbole_Unite
    End Get
  End Property

  Public ReadOnly Property Lib_Unite As String
    Get
      Return _Lib_Unite
    End Get
  End Property

  Public ReadOnly Property Nb_Decimales As Integer
    Get
      Return _Nb_Decimales
    End Get
  End Property

  Public ReadOnly Property Contient_Decimales As Boolean
    Get
      Return _Flag_Contient_Decimales
    End Get
  End Property

  Public ReadOnly Property Diviser_Valeurs As Boolean
    Get
      Return _Flag_Diviser_valeurs
    End Get
  End Property

  Public ReadOnly Property Diviseur As Integer
    Get
      Return _Diviseur
    End Get
  End Property


  Public ReadOnly Property Valeur_Min As Double
    Get
      Return _Valeur_Min
    End Get
  End Property

  Public ReadOnly Property Valeur_Max As Double
    Get
      Return _Valeur_Max
    End Get
  End Property

  ''' <summary>
  ''' Resets every field before the style switch, so styles that set nothing keep no divisor, no
  ''' decimals and no division.
  ''' </summary>
  Public Sub New(p_Id_Style As eCubeStyleMesure, p_SymboleDevise As String)

    _Id_Style = p_Id_Style
    _Symbole_Devise = p_SymboleDevise
    _Flag_Diviser_valeurs = False
    _Diviseur = 1
    _Plafond_unite = Integer.MaxValue
    _Symbole_Unite = ""
    _Lib_Unite = ""
    _Symbole_Unite_divisee = ""
    _Lib_Unite_divisee = ""
    _Nb_Decimales = 0
    _Flag_Contient_Decimales = False
    _Valeur_Min = 0
    _Valeur_Max = 0

    Select Case _Id_Style

      ' With symbol € the divided unit becomes k€, used only once Corriger_Unite finds a value
      ' above 100000.
      Case eCubeStyleMesure.Devise
        _Symbole_Unite = _Symbole_Devise
        _Lib_Unite = _Symbole_Devise
        _Diviseur = 1000
        _Plafond_unite = 100000
        _Symbole_Unite_divisee = "k" & _Symbole_Devise
        _Lib_Unite_divisee = "k" & _Symbole_Devise
        _Nb_Decimales = 2

      Case eCubeStyleMesure.Pourcentage
        _Symbole_Unite = "%"
        _Lib_Unite = g_Local.GetText(IdRes, "_#0551", "Pourcentage")
        _Nb_Decimales = 2

      Case eCubeStyleMesure.Superficie
        _Symbole_Unite = "m²"
        _Lib_Unite = g_Local.GetText(IdRes, "_#0895", "Mètres carrés")
        _Nb_Decimales = 3

      Case eCubeStyleMesure.Poids
        _Symbole_Unite = "T"
        _Lib_Unite = g_Local.GetText(IdRes, "_#1029", "Tonnes")
        _Nb_Decimales = 3

      ' ConsoPoids, Grammage and TpsJ keep 0 decimals and no divisor.
      Case eCubeStyleMesure.ConsoPoids
        _Symbole_Unite = "kg"
        _Lib_Unite = g_Local.GetText(IdRes, "_#1030", "Kilogrammes")


      Case eCubeStyleMesure.Grammage
        _Symbole_Unite = "g/m²"
        _Lib_Unite = g_Local.GetText(IdRes, "_#0923", "Grammage")

      Case eCubeStyleMesure.TpsH
        _Symbole_Unite = "H"
        _Lib_Unite = g_Local.GetText(IdRes, "_#0413", "Heures")
        _Nb_Decimales = 2

      Case eCubeStyleMesure.TpsJ
        _Symbole_Unite = "J"
        _Lib_Unite = g_Local.GetText(IdRes, "_#0792", "Jours")

      ' Division is already on, so Corriger_Unite skips this style and Corriger_Valeurs always
      ' converts: 150 minutes becomes CLng(150) \ 60 = 2 hours.
      Case eCubeStyleMesure.Minutes
        _Symbole_Unite = "H"
        _Lib_Unite = g_Local.GetText(IdRes, "_#0413", "Heures")
        _Nb_Decimales = 0
        _Flag_Diviser_valeurs = True
        _Diviseur = 60

      ' Unknown styles show no symbol and never divide.
      Case Else
        _Symbole_Unite = ""
        _Lib_Unite = g_Local.GetText(IdRes, "_#0909", "Quantité")

    End Select

  End Sub

  ''' <summary>
  ''' Gives 1000 for currency and 1 for every other style, including Minutes, whose constructor
  ''' divisor is 60.
  ''' </summary>
  Private Function Get_Diviseur_CubeStyle() As Integer

    Select Case _Id_Style

      Case eCubeStyleMesure.Devise
        Return 1000
      Case Else
        Return 1

    End Select

  End Function

  ''' <summary>
  ''' The array is only read here; the check runs only when a divisor exists and division is still
  ''' off. A single value above the ceiling switches the whole series to the divided unit. An empty
  ''' array gives an upper bound of -1, so the loop does nothing.
  ''' </summary>
  Public Sub Corriger_Unite(ByRef p_Valeurs() As Double)

    If _Diviseur > 1 And Not _Flag_Diviser_valeurs Then

      For I = 0 To p_Valeurs.GetUpperBound(0)
        If p_Valeurs(I) > _Plafond_unite Then
          _Flag_Diviser_valeurs = True
          Exit For
        End If
      Next

      ' Once set, the flag stays on, so later calls neither re-check nor swap the unit back.
      If _Flag_Diviser_valeurs Then
        _Symbole_Unite = _Symbole_Unite_divisee
        _Lib_Unite = _Lib_Unite_divisee
      End If

    End If

  End Sub

  ''' <summary>
  ''' Changes the caller's array in place, and only when division is on.
  ''' </summary>
  Public Sub Corriger_Valeurs(ByRef p_Valeurs() As Double)

    If _Flag_Diviser_valeurs Then
      For I = 0 To p_Valeurs.GetUpperBound(0)
        ' CLng rounds to the nearest whole number, with halves going to the even one, and then
        ' integer division truncates toward zero: 123456.7 becomes 123457 \ 1000 = 123, and -1500
        ' becomes -1. Decimals are lost, and a value outside the Long range raises an overflow.
        p_Valeurs(I) = CLng(p_Valeurs(I)) \ _Diviseur
      Next
    End If

  End Sub

  ''' <summary>
  ''' Never resets, so repeated calls widen the same bounds and the decimals flag only turns on.
  ''' </summary>
  Public Sub Calculer_MinMax(p_valeurs As Double())

    For Each l_valeur As Double In p_valeurs

      _Valeur_Min = Math.Min(_Valeur_Min, l_valeur)
      _Valeur_Max = Math.Max(_Valeur_Max, l_valeur)

      ' A value such as 2.5 truncates to 2, which differs, so the measure is marked as having
      ' decimals.
      If Math.Truncate(l_valeur) <> l_valeur Then
        _Flag_Contient_Decimales = True
      End If

    Next


  End Sub

#End Region

End Class
