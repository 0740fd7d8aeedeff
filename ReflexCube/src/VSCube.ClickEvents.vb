' Declares the events for cell clicks, cell double-clicks and column-header double-clicks on the
' control.
Option Strict Off
Option Explicit On

Partial Public Class VSCube
	Inherits System.Windows.Forms.UserControl
	
	Public Event ColumnHeaderDoubleClick As VSCubeHeaderClicEventHandler
	
	Public Event CellClick As VSCubeCellClicEventHandler
	
	Public Event CellDoubleClick As VSCubeCellClicEventHandler
	
End Class
