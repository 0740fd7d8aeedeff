' Serves geographic reference data (countries, geographic sectors, French regions, departments and
' communes) and resolves French postal codes to their department, region and neighbouring
' departments. The reference tables are cached as typed datasets, each loaded once on first use
' through the generic data layer via zInitDs. Postal-code lookups are delegated to claDataGeo, and
' their results are copied into fields that the read-only properties expose, so callers must call
' Get_DepartementRegion before reading those properties. Setting Cod_pays or Id_Sect_Geo also
' fills the matching label from the cached tables.
Imports ReflexClient.Common

Partial Public Class claAppGeo

#Region "Membres"

    ''' <summary>
    ''' Performs the postal-code lookups, country checks and commune list fills; its result
    ''' properties are copied into this object's fields after each successful call.
    ''' </summary>
    Dim cDl As DataLayer.claDataGeo

    ''' <summary>
    ''' Generic list loader shared by every cached dataset; it also receives the VoirAnnules flag.
    ''' </summary>
    Private cDg As DataLayer.claDataGenerique


    Private mCod_pays As String = "" 'Code du pays en cours
    Private mLib_pays As String = ""
    Private mId_Sect_geo As Integer = 0
    Private mLib_Sect_geo As String = ""
    Private mEst_pays_fr As Boolean = False
    Private mCod_departem_fr As String = ""
    Private mLib_departem_fr As String = ""
    Private mCod_region_fr As String = ""
    Private mLib_region_fr As String = ""
    ''' <summary>
    ''' Holds the reference handed back by the data layer or by Clear_DepartementRegion, so its
    ''' identity changes after each lookup.
    ''' </summary>
    Private mCod_departement_voisins As New ArrayList


    ''' <summary>
    ''' Each cached dataset stays Nothing until first use and is never refilled once loaded.
    ''' </summary>
    Private dsSectGeo As dsSectGeo0
    Private dsPays As dsPays0
    Private dsCommune_fr As dsCommuneFr0
    Private dsDepartementFr As dsDepartemFr0
    Private dsRegionFr As dsRegionFr0

    Private mId_Env As Integer
    Private mVoirAnnules As Boolean = False

#End Region

#Region "Proprietés Publiques"

    Public Property VoirAnnules() As Boolean
        Get
            Return mVoirAnnules
        End Get
        Set(ByVal Value As Boolean)
            mVoirAnnules = Value
            ' Only datasets loaded after this change go through cDg with the new flag; datasets
            ' already cached keep their rows.
            cDg.VoirAnnules = Value
        End Set
    End Property

    Public ReadOnly Property Est_pays_fr() As Boolean
        Get
            Return mEst_pays_fr
        End Get
    End Property

    Public ReadOnly Property Cod_departem_fr() As String
        Get
            Return mCod_departem_fr
        End Get
    End Property

    Public ReadOnly Property Lib_departem_fr() As String
        Get
            Return mLib_departem_fr
        End Get
    End Property

    Public ReadOnly Property Cod_region_fr() As String
        Get
            Return mCod_region_fr
        End Get
    End Property

    Public ReadOnly Property Lib_region_fr() As String
        Get
            Return mLib_region_fr
        End Get
    End Property

    Public ReadOnly Property Cod_departement_voisins() As ArrayList
        Get
            Return mCod_departement_voisins
        End Get
    End Property

    Public Property Cod_pays() As String
        Get
            Return mCod_pays
        End Get
        Set(ByVal Value As String)

            mCod_pays = Value

            ' Loads the country table if needed; an unknown code leaves the label as "".
            mLib_pays = zgetLib_pays(Value)


            ' The French test uses the fixed code list in EstUnPaysFrancais, not the country
            ' table.
            mEst_pays_fr = EstUnPaysFrancais(Value)


        End Set
    End Property

    Public ReadOnly Property Lib_pays() As String
        Get
            Return mLib_pays
        End Get
    End Property


    Public ReadOnly Property Lib_Sect_geo() As String
        Get
            Return mLib_Sect_geo
        End Get
        
    End Property


    Public Property Id_Sect_Geo() As Integer
        Get
            Return mId_Sect_geo
        End Get
        Set(ByVal Value As Integer)
            mId_Sect_geo = Value

            ' An id with no matching sector row gives an empty label rather than an error.
            mLib_Sect_geo = Get_Lib_SectGeo(Value)
        End Set
    End Property


    Public ReadOnly Property ds_SectGeo() As dsSectGeo0
        Get
            ' Lazy load: the first read creates and fills the dataset, and later reads return the
            ' same instance.
            If dsSectGeo Is Nothing = True Then
                dsSectGeo = New dsSectGeo0
                zInitDs(dsSectGeo)

            End If

            Return dsSectGeo
        End Get
    End Property

    Public ReadOnly Property ds_Pays() As dsPays0
        Get
            If dsPays Is Nothing = True Then
                dsPays = New dsPays0
                zInitDs(dsPays)

            End If

            Return dsPays
        End Get
    End Property


    Public ReadOnly Property ds_RegionFr() As dsRegionFr0
        Get
            If dsRegionFr Is Nothing = True Then
                dsRegionFr = New dsRegionFr0
                zInitDs(dsRegionFr)

            End If

            Return dsRegionFr
        End Get
    End Property
     

    Public ReadOnly Property ds_departemFr() As dsDepartemFr0
        Get
            If dsDepartementFr Is Nothing = True Then
                dsDepartementFr = New dsDepartemFr0
                zInitDs(dsDepartementFr)

            End If

            Return dsDepartementFr
        End Get
    End Property

    Public ReadOnly Property ds_CommuneFr() As dsCommuneFr0
        Get
            If dsCommune_fr Is Nothing = True Then
                dsCommune_fr = New dsCommuneFr0
                zInitDs(dsCommune_fr)

            End If

            Return dsCommune_fr
        End Get
    End Property


#End Region


#Region "Constructeur"

    Public Sub New(ByVal p_Id_env As Integer)

        mId_Env = p_Id_env

        cDl = New DataLayer.claDataGeo(p_Id_env, oDataBase)

        cDg = New DataLayer.claDataGenerique(p_Id_env, oDataBase)

    End Sub

#End Region

#Region "Méthodes Privés"

    Private Function zgetLib_pays(ByVal x As String) As String

        ' Same lazy load as ds_Pays, repeated here so the Cod_pays setter works even if ds_Pays
        ' was never read.
        If dsPays Is Nothing = True Then

            dsPays = New dsPays0
            zInitDs(dsPays)
        End If

        ' FindBycod_pays searches by the table's primary key, so at most one row matches.
        Dim drpays As dsPays0.crmp_paysRow = dsPays.crmp_pays.FindBycod_pays(x)

        If drpays Is Nothing Then

            Return ""
        End If

        Return drpays.lib_pays
         
    End Function

    Public Shared Function EstUnPaysFrancais(ByVal p_Cod_Pays As String) As Boolean

        ' Only these four codes count as French, so "FR" returns True and "BE" returns False.
        Select Case p_Cod_Pays

            Case "FR", "MC", "AD", "GP"

                Return True

            Case Else

                Return False
        End Select

    End Function

    ''' <summary>Charge la table de paramètres d'un dataset (adapter générique sur le nom de sa table).</summary>
    Private Sub zInitDs(ByVal ds As DataSet)
        ' The adapter is keyed on the first table's name, so each dataset passed here must contain
        ' at least one table.
        cDg.Initialiser_Adapter_Liste(ds, ds.Tables(0).TableName)
        cDg.Fill_Liste(ds)
    End Sub

    ''' <summary>
    ''' Loads only the datasets not yet cached; datasets already loaded are left as they are, not
    ''' reloaded.
    ''' </summary>
    Public Sub Refresh()

        If dsPays Is Nothing Then

            dsPays = New dsPays0
            zInitDs(dsPays)
        End If


        If dsSectGeo Is Nothing Then
            dsSectGeo = New dsSectGeo0
            zInitDs(dsSectGeo)
        End If


        If dsRegionFr Is Nothing Then
            dsRegionFr = New dsRegionFr0
            zInitDs(dsRegionFr)
        End If

        If dsDepartementFr Is Nothing Then
            dsDepartementFr = New dsDepartemFr0
            zInitDs(dsDepartementFr)
        End If


        If dsCommune_fr Is Nothing Then
            dsCommune_fr = New dsCommuneFr0
            zInitDs(dsCommune_fr)
        End If

    End Sub

#End Region


#Region "Procedures"

    ''' <summary>
    ''' Maps a schema table id to its lazily loaded dataset; any id not listed here returns Nothing.
    ''' </summary>
    Public Function Get_Dataset(ByVal Id_Table As eSchemaTable) As DataSet


        Select Case Id_Table

            Case eSchemaTable.crmp_pays

                Return ds_Pays

            Case eSchemaTable.crmp_sect_geo

                Return ds_SectGeo

            Case eSchemaTable.commune_fr

                Return ds_CommuneFr

            Case eSchemaTable.departement_fr

                Return ds_departemFr

            Case eSchemaTable.region_fr

                Return ds_RegionFr

            Case Else
                Return Nothing


        End Select

    End Function


    Public Function Get_DepartementRegion(ByVal p_Code_Postal As String) As Boolean

        With Me.cDl
            ' On success, all five results are copied from the data layer in one step, so the
            ' properties always describe the same postal code.
            If .Get_DepartementRegion(p_Code_Postal) = True Then

                mCod_departem_fr = .Cod_departement_fr
                mLib_departem_fr = .Lib_departement_fr

                mCod_region_fr = .Cod_region_fr
                mLib_region_fr = .Lib_region_fr

                mCod_departement_voisins = .Cod_departement_voisins

                Return True

            Else

                ' On failure, every field is reset, so values from an earlier postal code cannot
                ' remain.
                Clear_DepartementRegion()

                Return False

            End If


        End With


    End Function

    Public Sub Clear_DepartementRegion()
        mCod_departem_fr = ""
        mLib_departem_fr = ""
        mCod_region_fr = ""
        mLib_region_fr = ""
        ' A new list is assigned rather than cleared, so a list reference obtained earlier keeps
        ' its contents.
        mCod_departement_voisins = New ArrayList
    End Sub

    Public Function Get_DepartementsVoisins(ByVal p_Code_Postal As String) As Boolean

        With Me.cDl
            If .Get_DepartementsVoisins(p_Code_Postal) = True Then


                mCod_departement_voisins = .Cod_departement_voisins

                Return True

            Else

                ' Unlike Clear_DepartementRegion, this empties the current list in place, so a
                ' caller already holding the reference from Cod_departement_voisins sees it empty.
                ' The department and region fields are not touched.
                mCod_departement_voisins.Clear()

                Return False

            End If

        End With

    End Function

    Public Function Get_Lib_SectGeo(ByVal Id_SectGeo As Integer) As String

        Dim dr As dsSectGeo0.crmp_sect_geoRow

        If dsSectGeo Is Nothing Then

            dsSectGeo = New dsSectGeo0
            zInitDs(dsSectGeo)
        End If

        ' The lookup uses the primary key, so a missing id returns Nothing, which is turned into
        ' "".
        dr = dsSectGeo.crmp_sect_geo.FindByid_sect_geo(Id_SectGeo)

        If dr Is Nothing Then

            Return ""

        End If

        Return dr.lib_sect_geo


    End Function

    Public Function Existe_Pays(ByVal code_pays As String) As Boolean

        Return Me.cDl.Existe_Pays(code_pays)

    End Function

#End Region

#Region "Remplissage de Combos"

    Public Sub Fill_Liste_Communes_ByCode_Postal(ByVal ds As dsCommuneFr1, ByVal p_Code_Postal As String)
        ' Clearing first makes the fill replace the previous results instead of appending to them;
        ' the same applies to the two methods below.
        ds.Clear()

        Me.cDl.Fill_Liste_Communes_ByCodePostal(ds, p_Code_Postal)

    End Sub
     
    Public Sub Fill_Liste_Communes_ByVille(ByVal ds As dsCommuneFr1, ByVal p_Ville As String)
        ds.Clear()

        Me.cDl.Fill_Liste_Communes_ByVille(ds, p_Ville)

    End Sub

    Public Sub Fill_Liste_Communes_ByDepartement_Ville(ByVal ds As dsCommuneFr1, ByVal p_Code_Postal As String, ByVal p_Ville As String)

        ds.Clear()

        Me.cDl.Fill_Liste_Communes_ByCode_Postal_Ville(ds, p_Code_Postal, p_Ville)

    End Sub


#End Region

    ''' <summary>
    ''' Bumps the client database version string read from the registry, either in its first part
    ''' (major) or its second part (minor).
    ''' </summary>
    Public Sub Increment_Version_Communes(ByVal p_Majeure As Boolean)
         

        Dim Version_Bdd_Client As String = oDataBase.Registre.ReadKey(SERVEUR_REGISTRE, SERVEUR_REGISTRE_VERSION_BDD_CLIENT)

        Dim New_Version_Bdd_Client As String, Position_To_Increment As Integer

        ' For a dotted value, only the first two parts are kept. For example, "3.7" becomes "3.8"
        ' for a minor bump and "4.7" for a major one, and "1.2.3" becomes "1.3" for a minor bump.
        If Version_Bdd_Client.Contains(".") = True Then

            Dim Data() As String = Version_Bdd_Client.Split(".")

            If p_Majeure = True Then

                Position_To_Increment = 0

            Else

                Position_To_Increment = 1

            End If

            ' Val turns a non-numeric part into 0, so "x.5" with a major bump becomes "1.5".
            Data(Position_To_Increment) = Val(Data(Position_To_Increment)) + 1

            New_Version_Bdd_Client = Data(0) & "." & Data(1)

        ElseIf p_Majeure = True Then

            ' A value without a dot, such as "5", becomes "6.0" for a major bump and "5.1" for a
            ' minor one.
            New_Version_Bdd_Client = Val(Version_Bdd_Client) + 1 & "." & "0"

        Else

            New_Version_Bdd_Client = Version_Bdd_Client & ".1"

        End If

        oDataBase.Registre.WriteKey(SERVEUR_REGISTRE, New_Version_Bdd_Client)
         

    End Sub

   
End Class
