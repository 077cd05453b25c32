' Declares the main form's shared state, with no logic of its own: layout margin constants,
' tab-change tracking, the selected table's key and name, info for the selected and abandoned
' controllers, and flags for changed values and the user-message blinker.
#Region " Option & Imports "
Option Strict On
Option Explicit On
Imports Ralsator
Imports System.Data.SqlClient
Imports System.Deployment.Application
Imports FarmNet.SharedInfo
Imports Belrirel
Imports ZalviNo

#End Region

Partial Friend Class mfrmMain
    Inherits System.Windows.Forms.Form

#Region "Controls"
    ''' <summary>
    ''' Standard Windows Forms container that holds the components owned by this form.
    ''' </summary>
    Private components As System.ComponentModel.IContainer
#End Region

#Region "Constants"
    Private Const DEFAULT_MARGIN_TO_SEND_BTN As Integer = 10
    Private Const MARGIN_FROM_SEND_BTN_TO_SCREEN_BUTTOM As Integer = 10
#End Region

#Region "Private Fields"
    Private Go_to_Main As Boolean

    Private m_boolValueHasChanged As Boolean


    '----->Collect  Data Tables

    '----->Collect  Data Tables

    '----->Data Tables Of Tables  ******

    Public dt2_table As DataTable        'Temporary


    '----->
    Private PrintDoc As cPrinter
    Private m_labelCtrlSubMenuHeader As Label
    Private m_strSelectedTableKey As String
    Private m_strSelectedTableName As String
    '----->
    Public real_time_chart As ZalviNo.Chart
    '----->


    'hide controllers that are abandoned
    Private m_intChangedTab As Integer = -1
    ''' <summary>
    ''' Paired with m_intChangedTab, which starts at -1, so it holds no valid tab index until a
    ''' change is recorded.
    ''' </summary>
    Private m_intPreviousTab As Integer
    ''' <summary>
    ''' The abandoned controller's info is kept apart from the selected controller's info, so each
    ''' can be handled on its own.
    ''' </summary>
    Private m_objDataOfAbandonedContoller As DalnoMex.ControllerInfo
    Private m_objDataOfSelectedContoller As DalnoMex.ControllerInfo


    '***************
    Private m_frmForm As Form
    '*********New versions settings****
    Private m_intMenuWidth As Integer
    Private m_objSaveAndLoad As clsSaveAndLoad
    Private m_strUserMessage As String

    Private m_intUserMessageDisplayTime As Integer

#End Region

#Region "Consts"
    Private Const SIRAN As Boolean = True
#End Region

    Private m_strControName As String
    Private m_strControlField As String
    Private m_objValue As Object
    '************For blink User Message

    Private m_boolTurnOffBlinker As Boolean

End Class
