' Builds a keyed catalogue of chart variants for cube data. Each variant maps to a broader chart
' family and a localized caption, and the class remembers which variant is currently chosen. The
' constructor fills the dictionary through the overloaded Add, which stamps each entry's Id with
' its key. It then selects the 2D histogram as the default. Selection looks entries up by key, so
' it only works once the catalogue has been filled.
Imports ReflexClient.Common

''' <summary>
''' Keys are concrete chart variants, and each value holds the variant's family and caption.
''' </summary>
Public Class dicGraphGroupCube : Inherits Dictionary(Of dicGraphGroupCube.eGraphGroupCube, dicGraphGroupCube.claGraphGroupCube)

	''' <summary>
	''' These are the broad chart families, and several variants can share one: Histo, Histo3d and
	''' HistoCyl all map to Histo.
	''' </summary>
	Public Enum eGraphTypeCube
		Aucun
		Histo
		Barre
		Courbe
		Aire
		Secteur
		Pyramide
		Radar
		Nuage
		Bulle
		Treemap
	End Enum

	''' <summary>
	''' These are the concrete variants used as dictionary keys, and f_Initialiser adds one entry
	''' for each member.
	''' </summary>
	Public Enum eGraphGroupCube
		Aucun
		Histo
		Histo3d
		HistoCyl
		Barre
		Barre3d
		BarreCyl
		Courbe
		Courbe3d
		Aire
		Aire3d
		Secteur
		Pyramide
		Radar
		RadarPlein
		Nuage
		Bulle
		Treemap
	End Enum

	Public Class claGraphGroupCube
		Public Property Id As eGraphGroupCube
		Public Property Description As String = ""
		Public Property GraphType As eGraphTypeCube

		''' <summary>
		''' Returns the enum member name of Id, for example "Histo3d". An entry never passed through
		''' Add keeps the default Id, which is Aucun.
		''' </summary>
		Public Function GetName() As String
			Return [Enum].GetName(GetType(eGraphGroupCube), Id)
		End Function

	End Class

	Private _SelectedItem As claGraphGroupCube
	Public Property SelectedItem As claGraphGroupCube
		Get
			Return _SelectedItem
		End Get
		Set(ByVal value As claGraphGroupCube)
			_SelectedItem = value
		End Set
	End Property

	Public Sub New(ByVal p_oBag As claBag)

		Call f_Initialiser(p_oBag)
		' This must follow f_Initialiser, because Select reads through Item, which throws
		' KeyNotFoundException for a key that is absent.
		Call [Select](eGraphGroupCube.Histo)

	End Sub

	Public Sub [Select](ByVal p_GroupCube As eGraphGroupCube)
		' For a missing key Item throws before the assignment, so the previous selection stays in
		' place.
		_SelectedItem = Me.Item(p_GroupCube)
	End Sub

	''' <summary>
	''' Shadows the base Add so that Id equals the key for entries added through this class. A
	''' duplicate key still throws ArgumentException from MyBase.Add.
	''' </summary>
	Public Overloads Sub Add(key As eGraphGroupCube, value As claGraphGroupCube)
		value.Id = key
		MyBase.Add(key, value)
	End Sub

	Private Sub f_Initialiser(ByVal p_oBag As claBag)

		' Aucun gets no caption, so its Description keeps the empty-string default.
		Add(eGraphGroupCube.Aucun, New claGraphGroupCube With {
				.GraphType = eGraphTypeCube.Aucun
		})

		Add(eGraphGroupCube.Histo, New claGraphGroupCube With {
				.Description = g_Local.GetText(Asy.IdRes, "_#1667", "Histogramme 2D"), ' Histogramme 2D
				.GraphType = eGraphTypeCube.Histo
				})

		Add(eGraphGroupCube.Histo3d, New claGraphGroupCube With {
				.Description = g_Local.GetText(Asy.IdRes, "_#1668", "Histogramme 3D"), ' Histogramme 3D
				.GraphType = eGraphTypeCube.Histo
		})

		Add(eGraphGroupCube.HistoCyl, New claGraphGroupCube With {
				.Description = g_Local.GetText(Asy.IdRes, "_#1669", "Cylindres 3D"), ' Cylindres 3D
				.GraphType = eGraphTypeCube.Histo
		})

		Add(eGraphGroupCube.Barre, New claGraphGroupCube With {
				.Description = g_Local.GetText(Asy.IdRes, "_#1670", "Barres 2D"), ' Barres 2D
				.GraphType = eGraphTypeCube.Barre
		})

		Add(eGraphGroupCube.Barre3d, New claGraphGroupCube With {
				.Description = g_Local.GetText(Asy.IdRes, "_#1671", "Barres 3D"), ' Barres 3D
				.GraphType = eGraphTypeCube.Barre
		})

		' BarreCyl reuses resource "_#1669" from HistoCyl, so both variants show the same caption
		' while belonging to different families.
		Add(eGraphGroupCube.BarreCyl, New claGraphGroupCube With {
				.Description = g_Local.GetText(Asy.IdRes, "_#1669", "Cylindres 3D"), ' Cylindres 3D
				.GraphType = eGraphTypeCube.Barre
		})

		Add(eGraphGroupCube.Courbe, New claGraphGroupCube With {
				.Description = g_Local.GetText(Asy.IdRes, "_#1672", "Courbes 2D"), ' Courbes 2D
				.GraphType = eGraphTypeCube.Courbe
		})

		Add(eGraphGroupCube.Courbe3d, New claGraphGroupCube With {
				.Description = g_Local.GetText(Asy.IdRes, "_#1673", "Courbes 3D"), ' Courbes 3D
				.GraphType = eGraphTypeCube.Courbe
		})

		Add(eGraphGroupCube.Aire, New claGraphGroupCube With {
				.Description = g_Local.GetText(Asy.IdRes, "_#1674", "Aires 2D"), ' Aires 2D
				.GraphType = eGraphTypeCube.Aire
		})

		Add(eGraphGroupCube.Aire3d, New claGraphGroupCube With {
				.Description = g_Local.GetText(Asy.IdRes, "_#1675", "Aires 3D"), ' Aires 3D
				.GraphType = eGraphTypeCube.Aire
		})

		Add(eGraphGroupCube.Secteur, New claGraphGroupCube With {
				.Description = g_Local.GetText(Asy.IdRes, "_#1536", "Secteurs"), ' Secteurs
				.GraphType = eGraphTypeCube.Secteur
		})

		Add(eGraphGroupCube.Treemap, New claGraphGroupCube With {
			.Description = g_Local.GetText(Asy.IdRes, "_#2038", "Treemap"), ' Treemap
			.GraphType = eGraphTypeCube.Treemap
		})

		Add(eGraphGroupCube.Pyramide, New claGraphGroupCube With {
				.Description = g_Local.GetText(Asy.IdRes, "_#1676", "Pyramides"), ' Pyramides
				.GraphType = eGraphTypeCube.Pyramide
		})

		Add(eGraphGroupCube.Radar, New claGraphGroupCube With {
				.Description = g_Local.GetText(Asy.IdRes, "_#1677", "Radars"), ' Radars
				.GraphType = eGraphTypeCube.Radar
		})

		' RadarPlein belongs to the Radar family, and here it differs from Radar only by its key
		' and caption.
		Add(eGraphGroupCube.RadarPlein, New claGraphGroupCube With {
				.Description = g_Local.GetText(Asy.IdRes, "_#1678", "Radars pleins"), ' Radars pleins
				.GraphType = eGraphTypeCube.Radar
		})

		Add(eGraphGroupCube.Nuage, New claGraphGroupCube With {
				.Description = g_Local.GetText(Asy.IdRes, "_#1679", "Nuages de points"), ' Nuages de points
				.GraphType = eGraphTypeCube.Nuage
		})
		' Bulle is added last, which completes one entry for every eGraphGroupCube member.
		Add(eGraphGroupCube.Bulle, New claGraphGroupCube With {
				.Description = g_Local.GetText(Asy.IdRes, "_#1665", "Bulles"), ' Bulles
				.GraphType = eGraphTypeCube.Bulle
		})

	End Sub

End Class
