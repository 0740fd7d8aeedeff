Public Class claBagParameter

    Private _Name As String                             ' Nom du paramètre
    Private _type As eDataType                          ' Type du paramètre
    Private _Column As String                           ' Colonne de la table concernée
    Private _Original As Boolean                        ' Valeur originale (Sql Server)

    Public Property Name() As String
        ' Propriétés du nom du paramètre
        Get
            Return Me._Name
        End Get
        Set(ByVal Value As String)
            Me._Name = Value
        End Set
    End Property

    Public Property DataType() As eDataType
        ' Propriétés du type du paramètre
        Get
            Return Me._type
        End Get
        Set(ByVal Value As eDataType)
            Me._type = Value
        End Set
    End Property

    Public Property Column() As String
        ' Propriétés de la colonne de la table concernée
        Get
            Return Me._Column
        End Get
        Set(ByVal Value As String)
            Me._Column = Value
        End Set
    End Property

    Public Property Original() As Boolean
        ' Propriétés de la valeur originale
        Get
            Return Me._Original
        End Get
        Set(ByVal Value As Boolean)
            Me._Original = Value
        End Set
    End Property

    Public Sub New()
    End Sub

End Class
