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

#Region "Champs d'instance"

    Private aap As claBag
    Private acc As claJournal
    Private ace As List(Of eTypeCube)

#End Region


    Public Sub Definir_Options_Cube_Serveur()

        Me.acd = New List(Of eTypeCube)

        For Each t As eTypeCube In Me.ace

            Dim key As String = "Cube"

            key = key + t.ToString()

            If CBool(Me.aaq.Registre.ReadKey(key, ".ApplicationIsClose")) Then
            Else
                Me.acd.Add(t)
            End If

        Next


    End Sub

    Public Sub Sauvegarder_AutoSync_Options_Cube(ByVal p_TypeCube As eTypeCube, ByVal p_Value As Boolean)

        Dim key As String = "Cube"

        key += p_TypeCube.ToString()

        Me.aaq.Registre.WriteKey(key, CStr(p_Value))

        If p_Value = True Then

            If Me.acd.Contains(p_TypeCube) = False Then
                Me.acd.Add(p_TypeCube)
            End If

        Else

            If Me.acd.Contains(p_TypeCube) Then
                Me.acd.Remove(p_TypeCube)
            End If

        End If


    End Sub

    Public Sub f_Add_Msg_Journal(ByVal p_msg As String)

        If Not Me.aap.GlobalInfo.ModeBatch Then
            Me.acc.AjouterInfo(p_msg)
        Else
            Me.aap.Batch.Journal.AjouterInfo(p_msg)
        End If


    End Sub

    Public Delegate Sub RafraichirFenetreProgressionEventHandler()

End Class
