Imports System.Security.Cryptography
Imports System.Resources
Imports System.Runtime.InteropServices
Imports ClosedXML.Excel
Imports System.Windows
Imports System.Windows.Forms
Imports CalreVo.Kernel

Imports ReflexClient.DataLayer
Imports ReflexClient.Common
Imports ReflexClient.BusinessLayer


Partial Public Class ClaAppLayer


    ''' <summary>
    ''' Rebuilds m_Liste_Cube_Serveur from scratch. It keeps only the licensed cubes whose registry
    ''' key, "Cube" followed by the enum name, reads as True. A missing key falls back to "False",
    ''' so a cube that was never set stays out.
    ''' </summary>
    Public Sub Definir_Options_Cube_Serveur()

        Me.m_Liste_Cube_Serveur = New List(Of eTypeCube)

        For Each t As eTypeCube In Me.m_Liste_Cube_Licence

            Dim key As String = "Cube"

            key = key + t.ToString()

            If CBool(Me.m_DataBase.Registre.ReadKey(key, CStr(False))) Then
                Me.m_Liste_Cube_Serveur.Add(t)
            End If

        Next


    End Sub

    ''' <summary>
    ''' Writes the same "Cube" plus enum name key that Definir_Options_Cube_Serveur reads. It then
    ''' adds or removes the cube in the in-memory list without creating duplicates. The list must
    ''' already exist, having been created by Definir_Options_Cube_Serveur.
    ''' </summary>
    Public Sub Sauvegarder_AutoSync_Options_Cube(ByVal p_TypeCube As eTypeCube, ByVal p_Value As Boolean)

        Dim key As String = "Cube"

        key += p_TypeCube.ToString()

        Me.m_DataBase.Registre.WriteKey(key, CStr(p_Value))

        If p_Value = True Then

            If Me.m_Liste_Cube_Serveur.Contains(p_TypeCube) = False Then
                Me.m_Liste_Cube_Serveur.Add(p_TypeCube)
            End If

        Else

            If Me.m_Liste_Cube_Serveur.Contains(p_TypeCube) Then
                Me.m_Liste_Cube_Serveur.Remove(p_TypeCube)
            End If

        End If


    End Sub

    ''' <summary>
    ''' Sends the message to the batch journal in batch mode, and otherwise to Ajouter_Info_Journal.
    ''' </summary>
    Public Sub f_Add_Msg_Journal(ByVal p_msg As String)

        If Not Me.m_oBag.GlobalInfo.ModeBatch Then
            Ajouter_Info_Journal(p_msg)
        Else
            Me.m_oBag.Batch.Journal.AjouterInfo(p_msg)
        End If


    End Sub

    Public Delegate Sub RafraichirFenetreProgressionEventHandler()

End Class
