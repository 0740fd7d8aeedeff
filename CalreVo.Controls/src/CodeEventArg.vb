''' <summary>
''' Event arguments that carry one code string through a read-write property; the parameterless
''' constructor starts it as an empty string.
''' </summary>
Public Class CodeEventArg : Inherits EventArgs

#Region "Private member variables"
   Private mstrCode As String
#End Region

#Region "Properties"
   Public Property Code() As String
      Get
         Code = mstrCode
      End Get
      Set(ByVal value As String)
         mstrCode = value
      End Set
   End Property
#End Region

#Region "Constructors"
   Public Sub New()
      mstrCode = String.Empty
   End Sub

   ''' <summary>
   ''' The value is kept as given, so passing Nothing leaves Code as Nothing rather than empty.
   ''' </summary>
   Public Sub New(ByVal p_strCode As String)
      mstrCode = p_strCode
   End Sub
#End Region

End Class
