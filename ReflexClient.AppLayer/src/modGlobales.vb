Imports CalreVo.Kernel
Imports ReflexClient.DataLayer

Module modGlobales
    ''' <summary>
    ''' La base de donnee
    ''' </summary>
    Public oDataBase As claDataBaseClient

    ''' <summary>
    ''' Le localisateur de resource   
    ''' </summary>
    Public Loc As ClaLocalisation
End Module
