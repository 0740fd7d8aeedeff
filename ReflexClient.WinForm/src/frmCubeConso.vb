' Designer-managed half of a Windows Forms window that declares its controls, its component
' container and the private state shared with the rest of the class. Dispose releases the
' component container first and then always passes control to the base Form. The WithEvents
' controls include two consolidation-phase check boxes, panels, labels, a history flow panel, a
' currency text box and a button. None of the private fields is assigned here.
Option Explicit On

Imports VI = VSFramework.TypeInformationMessage
Imports VSFramework
Imports VSWebDCL, VSWebBU
Imports ReflexClient.AppLayer
Imports ReflexClient.Common
Imports System.Data.SqlClient
Imports System.ComponentModel


<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmCubeConso
    Inherits System.Windows.Forms.Form

    'Form reemplaza a Dispose para limpiar la lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Try/Finally ensures the base Form is still disposed even if releasing the components
        ' throws.
        Try
            ' Components are released only on an explicit dispose, not during finalization. The
            ' container may be Nothing if the designer never needed it.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets Handles clauses elsewhere in the class bind directly to these controls'
    ''' events.
    ''' </summary>
    Friend WithEvents chk_Consolidation_Phase_2 As System.Windows.Forms.CheckBox
    Friend WithEvents lbl_Titre_consolidation As System.Windows.Forms.Label
    Friend WithEvents chk_Consolidation_Phase_1 As System.Windows.Forms.CheckBox
    Friend WithEvents grp_MAJ As System.Windows.Forms.GroupBox
    Friend WithEvents chk_Forcer_Memorisation_n_r As System.Windows.Forms.CheckBox
    Friend WithEvents box_Parametres As System.Windows.Forms.GroupBox
    Friend WithEvents pan_Parametres As System.Windows.Forms.Panel
    Friend WithEvents pan_Devise As System.Windows.Forms.Panel
    Friend WithEvents txt_Devise As CalreVo.Controls.VSTextBox
    Friend WithEvents btn_MajAutoParametres As System.Windows.Forms.Button
    Friend WithEvents lbl_Message_Onglet_Cube As Label
    Friend WithEvents pan_Info As Panel
    Friend WithEvents lbl_Infos_Msg2 As Label
    Friend WithEvents lbl_Infos_Msg1 As Label
    Friend WithEvents lbl_DateJour As Label
    Friend WithEvents pic_Aide_DateFraicheur As PictureBox
    Friend WithEvents flp_Histo As FlowLayoutPanel
    Friend WithEvents lbl_DateSynchro As Label
    Friend WithEvents lbl_DateFraicheur As Label
    Friend WithEvents lbl_Source_DateSynchro As Label
    Friend WithEvents lbl_Source_DateFraicheur As Label
    Friend WithEvents lbl_Message_Progression As Label

    ''' <summary>
    ''' Reference-type fields start as Nothing and the Date field as its default value, so each must
    ''' be assigned before use.
    ''' </summary>
    Private _oBag As claBag
    Private _Date_Consolidation As Date

    Private _App_cube As claAppCubeAbstract
    Private _App_Cube_Env1 As claAppCubeAbstract
    Private _oBaseERP As claAppBaseCubePass
    Private _Win_Synchro As claWinCubeSynchro
    Private _Win_Conso As claWinCubeConso
    Private _ds_Export_Config As DataSet
    Private _ds_Env_Source As dsEnv0
    Private dt_Moteur As DataTable
    Private dt_TypeCube As DataTable
    Private dt_ImportExport_TypeCube As DataTable
    Private dt_HistoConso As dsCubeConfig.dtCubeConsolidationDataTable
    Private _Liste_Cubes_Conso As List(Of eTypeCube)
    Private _Liste_Cubes_Vider As List(Of eTypeCube)
    ''' <summary>
    ''' Being a Byte, this identifier can only hold values from 0 to 255.
    ''' </summary>
    Private _Id_TypeCube As Byte
    ''' <summary>
    ''' Starts as Nothing, so a Stopwatch must be created before timing begins.
    ''' </summary>
    Private _Chrono As Stopwatch

    Private _frmPopUp As frmPopUp

End Class
