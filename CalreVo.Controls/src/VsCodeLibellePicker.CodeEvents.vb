' Declares the picker's public events, plus a handler that clears the images-loaded flag and
' requests a repaint.
Imports System.Drawing.Drawing2D

Partial Public Class VsCodeLibellePicker
    Inherits UserControl

#Region "Evènements"

    Public Event Affiche_Code As Affiche_CodeEventHandler
    Public Event Demande_Filtrage As Demande_FiltrageEventHandler
    Public Event Changement_Code As Changement_CodeEventHandler
    Public Event Avant_Changement_Code As Avant_Changement_CodeEventHandler
    Public Event Selection As SelectionEventHandler
    Public Event NouveauCodeLibellePicker As NouveauCodeLibellePickerEventHandler

    ''' <summary>
    ''' Matches the standard EventHandler signature, so it can be attached to any EventHandler
    ''' event; sender and e are unused.
    ''' </summary>
    Private Sub ResetAndRepaint(ByVal sender As Object, ByVal e As EventArgs)
        _imagesLoaded = False
        ' Invalidate only queues the repaint; painting happens later on the message loop.
        Me.Invalidate()
    End Sub
#End Region

End Class
