Imports System.Data.SqlClient
Imports ReflexClient.Common
Imports CalreVo.Data
Imports CalreVo.Kernel

''' <summary>
''' Constructeur de commandes SQL Reflex
''' </summary>
Public Class claDataScript
    Inherits CalreVo.Data.claDataScript

End Class
