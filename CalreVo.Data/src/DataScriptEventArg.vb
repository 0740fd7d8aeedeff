''' <summary>
''' Carries one untyped value for claDataScript's progress, description and maximum-value event
''' handlers; the value stays Nothing unless passed to the constructor or set through Valeur.
''' </summary>
Public Class DataScriptEventArg
  Inherits EventArgs


  Private _oValeur As Object = Nothing

  Public Property Valeur() As Object
    Get
      Return _oValeur
    End Get
    Set(ByVal value As Object)
      _oValeur = value
    End Set
  End Property


  Public Sub New()
    MyBase.New()

  End Sub

  Public Sub New(ByVal p_oValeur As Object)
    Me.New()

    _oValeur = p_oValeur

  End Sub
End Class
